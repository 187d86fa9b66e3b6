' Stand-in for FastReport's exports (commercial engine, not served): writes the prepared pages as a plain PDF.
Imports System.Globalization

Namespace Export

    Public MustInherit Class ExportBase
        Friend MustOverride Sub Export(ByVal Report As Report, ByVal FileName As String)
    End Class

End Namespace

Namespace Export.Pdf

    ''' <summary>
    ''' One PDF page per prepared page, text only, in the standard Type1 Helvetica fonts (WinAnsi, Latin-1 text).
    ''' </summary>
    Public Class PDFExport
        Inherits ExportBase

        Friend Overrides Sub Export(ByVal Report As Report, ByVal FileName As String)
            ' Characters outside Latin-1 become "?" here, whereas FastReport's PDFExport embeds
            ' fonts and can keep Unicode text.
            Dim enc As Text.Encoding = Text.Encoding.GetEncoding(28591)
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Dim offs As New List(Of Long)
            Using fs As New IO.FileStream(FileName, IO.FileMode.Create)
                Dim w = Sub(s As String)
                            Dim b As Byte() = enc.GetBytes(s)
                            fs.Write(b, 0, b.Length)
                        End Sub
                Dim obj = Sub(s As String)
                              offs.Add(fs.Position)
                              w(offs.Count & " 0 obj" & vbLf & s & vbLf & "endobj" & vbLf)
                          End Sub
                w("%PDF-1.4" & vbLf)
                obj("<< /Type /Catalog /Pages 2 0 R >>")
                obj("<< /Type /Pages /Kids [" & String.Join(" ", Enumerable.Range(0, Report.Pages.Count).Select(Function(i) (5 + 2 * i) & " 0 R")) & "] /Count " & Report.Pages.Count & " >>")
                obj("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
                obj("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>")
                For Each pg As List(Of Report.TextItem) In Report.Pages
                    Dim sb As New Text.StringBuilder
                    For Each t As Report.TextItem In pg
                        sb.AppendFormat(inv, "BT /F{0} {1:0.##} Tf {2:0.##} {3:0.##} Td ({4}) Tj ET" & vbLf, If(t.Bold, 2, 1), t.Size, t.X, t.Y, t.Text.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)"))
                    Next
                    obj(String.Format(inv, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0:0.##} {1:0.##}] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents {2} 0 R >>", Report.PageWidth, Report.PageHeight, offs.Count + 2))
                    obj("<< /Length " & enc.GetByteCount(sb.ToString) & " >>" & vbLf & "stream" & vbLf & sb.ToString & "endstream")
                Next
                Dim xref As Long = fs.Position
                w("xref" & vbLf & "0 " & (offs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o As Long In offs
                    w(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                w("trailer" & vbLf & "<< /Size " & (offs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub

    End Class

End Namespace
