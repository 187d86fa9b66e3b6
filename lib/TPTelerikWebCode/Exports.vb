Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace TPTelerikWebCode

    Public Class Exports

        ''' <summary>
        ''' Writes the given fields of Table into a one-sheet .xlsx: a header row with Captions (wrapped,
        ''' so a caption may hold a line break), then one row per record. A value with a non-empty
        ''' format is written as its formatted text; numbers as numbers. Widths are in characters.
        ''' </summary>
        Public Function ExportToExcel(ByVal Table As DataTable, ByVal SheetName As String, ByVal Fields As String(), ByVal Captions As String(), ByVal Widths As Short(), ByVal Formats As String()) As MemoryStream
            Dim ms As New MemoryStream
            Using doc = SpreadsheetDocument.Create(ms, SpreadsheetDocumentType.Workbook)
                Dim wbp = doc.AddWorkbookPart()
                wbp.Workbook = New Workbook()
                ' Cell format 0 is the default style and format 1 turns on wrapping; only the
                ' header cells are given index 1.
                wbp.AddNewPart(Of WorkbookStylesPart)().Stylesheet = New Stylesheet(
                    New Fonts(New Font()), New Fills(New Fill(), New Fill()), New Borders(New Border()),
                    New CellFormats(New CellFormat(), New CellFormat(New Alignment With {.WrapText = True}) With {.ApplyAlignment = True}))

                Dim cols As New Columns
                ' Widths and Formats are read by the same index as Fields, so they need at least
                ' as many entries; Column Min and Max are 1-based, so field 0 becomes column A.
                For i As Integer = 0 To Fields.Length - 1
                    cols.Append(New Column With {.Min = CUInt(i + 1), .Max = CUInt(i + 1), .Width = Widths(i), .CustomWidth = True})
                Next
                Dim sd As New SheetData
                Dim hdr As New Row
                ' Captions is looped on its own, so its length sets how many header cells there
                ' are, whatever the length of Fields.
                For Each c As String In Captions
                    hdr.Append(TextCell(c, 1UI))
                Next
                sd.Append(hdr)

                For Each dr As DataRow In Table.Rows
                    Dim r As New Row
                    For i As Integer = 0 To Fields.Length - 1
                        Dim v As Object = dr(Fields(i))
                        ' A NULL still gets an empty cell; cells carry no reference, so skipping
                        ' it would shift later values under the wrong header.
                        If IsDBNull(v) Then
                            r.Append(New Cell)
                        ElseIf Not String.IsNullOrEmpty(Formats(i)) AndAlso TypeOf v Is IFormattable Then
                            r.Append(TextCell(CType(v, IFormattable).ToString(Formats(i), Nothing), Nothing))
                        ElseIf IsNumeric(v) AndAlso Not TypeOf v Is String Then
                            ' The invariant culture keeps "." as the decimal point, which the file
                            ' format needs whatever the server's culture.
                            r.Append(New Cell With {.DataType = CellValues.Number, .CellValue = New CellValue(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))})
                        Else
                            r.Append(TextCell(v.ToString, Nothing))
                        End If
                    Next
                    sd.Append(r)
                Next

                Dim wsp = wbp.AddNewPart(Of WorksheetPart)()
                wsp.Worksheet = New Worksheet(cols, sd)
                ' The sheet is tied to its worksheet part by relationship ID.
                wbp.Workbook.AppendChild(New Sheets(New Sheet With {.Id = wbp.GetIdOfPart(wsp), .SheetId = 1UI, .Name = SheetName}))
            End Using
            ' Closing the document at End Using writes the package into ms; rewinding lets the
            ' caller read it from the start, and the caller disposes it.
            ms.Position = 0
            Return ms
        End Function

        Private Function TextCell(ByVal Text As String, ByVal Style As UInt32Value) As Cell
            ' Inline strings need no shared-string table, and Preserve keeps leading and trailing
            ' spaces; a Nothing Style leaves the attribute out, so data cells use format 0.
            Return New Cell(New InlineString(New Text(Text) With {.Space = SpaceProcessingModeValues.Preserve})) With {.DataType = CellValues.InlineString, .StyleIndex = Style}
        End Function

    End Class

End Namespace
