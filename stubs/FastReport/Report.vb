' Stand-in for FastReport's Report (commercial engine, not served): runs a .frx's query and lays out a plain text table.
'
' What it reads from the .frx (all other elements and attributes are ignored):
'  Report/Dictionary/*DataConnection (any element named ...DataConnection, e.g. MsSqlDataConnection): ConnectionString.
'    The first one is Dictionary.Connections(0); its first TableDataSource gives SelectCommand (MariaDB SQL)
'    and its CommandParameter children: Name (bound as @Name) and Expression="[ReportParam]" (the value set
'    with SetParameterValue; NULL when unset). Parameter elements may be declared; values come only from SetParameterValue.
'  Report/ReportPage: PaperWidth, PaperHeight, LeftMargin, TopMargin, BottomMargin (mm; defaults 210, 297, 10, 10, 10)
'    and its bands ReportTitleBand (first page), PageHeaderBand (every page), DataBand (once per row, in query order),
'    ReportSummaryBand (after the rows): Height, and their TextObject children: Left, Top (pixels, 96 dpi),
'    Text (may hold line breaks; "[Table.Column]" gives the row's column, "[Param]" a report parameter),
'    Font (e.g. "Arial, 10pt, style=Bold": the size and Bold are used), Format.Format (.NET format for dates/numbers).
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports MySqlConnector
Imports FastReport.Export

Public Class Report
    Implements IDisposable

    Friend Structure TextItem
        Public X, Y, Size As Double
        Public Bold As Boolean
        Public Text As String
    End Structure

    Private Frx As XElement
    Private ReadOnly Params As New Hashtable(StringComparer.OrdinalIgnoreCase)
    Private PageHeader As XElement
    Private CurY, Top, Bottom, Left As Double
    Friend PageWidth, PageHeight As Double
    Friend ReadOnly Pages As New List(Of List(Of TextItem))

    Public ReadOnly Property Dictionary As New Data.Dictionary

    Public ReadOnly Property Report As Report
        Get
            Return Me
        End Get
    End Property

    Public Sub Load(ByVal FileName As String)
        Frx = XElement.Load(FileName)
        Dictionary.Connections.Clear()
        For Each c As XElement In Frx.Element("Dictionary").Elements()
            If c.Name.LocalName.EndsWith("DataConnection") Then Dictionary.Connections.Add(New Data.DataConnectionBase With {.ConnectionString = c.@ConnectionString, .Table = c.Element("TableDataSource")})
        Next
    End Sub

    Public Sub SetParameterValue(ByVal Name As String, ByVal Value As Object)
        Params(Name) = Value
    End Sub

    ''' <summary>
    ''' Runs the query and lays the bands out on pages. True when the query ran.
    ''' </summary>
    Public Function Prepare() As Boolean
        Dim src As XElement = Dictionary.Connections(0).Table
        Dim rows As New DataTable
        Using cn As New MySqlConnection(Dictionary.Connections(0).ConnectionString), cmd As New MySqlCommand(src.@SelectCommand, cn)
            For Each p As XElement In src.Elements("CommandParameter")
                cmd.Parameters.AddWithValue("@" & p.@Name, If(Params(p.@Expression.Trim("["c, "]"c)), DBNull.Value))
            Next
            Call New MySqlDataAdapter(cmd).Fill(rows)
        End Using

        Dim pg As XElement = Frx.Element("ReportPage")
        Dim mm As Double = 72 / 25.4
        PageWidth = Val(If(pg.@PaperWidth, "210")) * mm
        PageHeight = Val(If(pg.@PaperHeight, "297")) * mm
        Left = Val(If(pg.@LeftMargin, "10")) * mm
        Top = PageHeight - Val(If(pg.@TopMargin, "10")) * mm
        Bottom = Val(If(pg.@BottomMargin, "10")) * mm
        PageHeader = pg.Element("PageHeaderBand")
        Pages.Clear()
        Pages.Add(New List(Of TextItem))
        CurY = Top
        PutBand(pg.Element("ReportTitleBand"), Nothing)
        PutBand(PageHeader, Nothing)
        For Each r As DataRow In rows.Rows
            PutBand(pg.Element("DataBand"), r)
        Next
        PutBand(pg.Element("ReportSummaryBand"), Nothing)
        Return True
    End Function

    Private Sub PutBand(ByVal Band As XElement, ByVal Row As DataRow)
        If Band Is Nothing Then Return
        Dim h As Double = Val(Band.@Height) * 0.75
        If CurY - h < Bottom AndAlso Band IsNot PageHeader Then
            Pages.Add(New List(Of TextItem))
            CurY = Top
            PutBand(PageHeader, Nothing)
        End If
        For Each t As XElement In Band.Elements("TextObject")
            Dim f As String = If(t.@Font, "Arial, 10pt")
            Dim size As Double = Val(f.Substring(f.IndexOf(",") + 1))
            Dim fmt As String = t.@<Format.Format>
            Dim lines As String() = Regex.Replace(If(t.@Text, ""), "\[([^\[\]]+)\]", Function(m) GetValue(m.Groups(1).Value, Row, fmt)).Split({vbCrLf, vbLf}, StringSplitOptions.None)
            For i As Integer = 0 To lines.Length - 1
                Pages(Pages.Count - 1).Add(New TextItem With {.X = Left + Val(t.@Left) * 0.75, .Y = CurY - Val(t.@Top) * 0.75 - size * (i + 1) * 1.15, .Size = size, .Bold = f.Contains("Bold"), .Text = lines(i)})
            Next
        Next
        CurY -= h
    End Sub

    Private Function GetValue(ByVal Expr As String, ByVal Row As DataRow, ByVal Fmt As String) As String
        Dim v As Object = If(Not Expr.Contains("."), Params(Expr), If(Row Is Nothing, Nothing, Row(Expr.Substring(Expr.LastIndexOf(".") + 1))))
        If TypeOf v Is IFormattable AndAlso Not String.IsNullOrEmpty(Fmt) Then Return CType(v, IFormattable).ToString(Fmt, Nothing)
        Return If(v Is Nothing, "", v.ToString)
    End Function

    Public Sub Export(ByVal Export As ExportBase, ByVal FileName As String)
        Export.Export(Me, FileName)
    End Sub

    ''' <summary>Drops the laid-out pages and the parameter values.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Pages.Clear()
        Params.Clear()
    End Sub

End Class
