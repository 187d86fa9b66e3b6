Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace TPTelerikWebCode

    ''' <summary>
    ''' Aspetto e colonne comuni delle RadGrid del back office, impostati all'Init della griglia.
    ''' </summary>
    Public NotInheritable Class RadGridLayout

        ''' <summary>
        ''' UniqueName values of the helper columns that ApplyStile adds; RowIconKey is also the
        ''' data field that holds each row's image URL.
        ''' </summary>
        Public Const RowIconKey As String = "RowIcon"
        Public Const RowFillerKey As String = "RowFiller"
        Public Const RowSelKey As String = "RowSel"
        Public Const EditColumnKey As String = "EditCommandColumn"

        ''' <summary>
        ''' Affects the whole grid, covering client row selection and column resizing; the columns
        ''' are added per table view by ApplyStile.
        ''' </summary>
        Public Shared Sub Customize(ByVal Grid As RadGrid)
            Grid.ClientSettings.Selecting.AllowRowSelect = True

            With Grid.ClientSettings.Resizing
                .AllowColumnResize = True
                .AllowRowResize = False
                .ResizeGridOnColumnResize = False
                .ClipCellContentOnResize = True
                .EnableRealTimeResize = False
                .AllowResizeToFit = True
            End With
        End Sub

        ''' <summary>
        ''' Aggiunge le colonne (array paralleli a DisplayColNames; larghezza 0 = colonna nascosta ma
        ''' leggibile, negativa = libera). DisplayFormat è un formato oppure il tipo "CheckBox", "Date"
        ''' o "Numeric". I testi senza righe valgono solo se non Nothing.
        ''' </summary>
        Public Shared Sub ApplyStile(ByVal TableView As GridTableView,
                                     ByVal DisplayColNames() As String,
                                     ByVal DisplayColWidth() As Short,
                                     ByVal DisplayColCaptions() As String,
                                     ByVal DisplayFormat() As String,
                                     ByVal EditableCols() As Boolean,
                                     ByVal AddRowIcon As Boolean,
                                     ByVal RowIconWidth As Integer,
                                     ByVal AddFiller As Boolean,
                                     ByVal AllowCustomPaging As Boolean,
                                     ByVal AllowMultiRowSelection As Boolean,
                                     ByVal PageSize As Integer,
                                     ByVal AllowPaging As Boolean,
                                     ByVal NoMasterRecordsText As String,
                                     ByVal NoDetailRecordsText As String,
                                     ByVal AllowEdit As Boolean,
                                     ByVal AddRowSel As Boolean)

            ' La selezione multipla è della griglia: la accendono solo le chiamate sulla tabella master (False lascia quella del markup).
            If TableView Is TableView.OwnerGrid.MasterTableView AndAlso (AllowMultiRowSelection OrElse AddRowSel) Then TableView.OwnerGrid.AllowMultiRowSelection = True

            ' Paging settings belong to this table view, so a master table and its detail tables
            ' can differ.
            TableView.AllowPaging = AllowPaging
            TableView.AllowCustomPaging = AllowCustomPaging
            TableView.PageSize = PageSize
            ' Nothing keeps the text set in the markup or by Telerik; an empty string does replace
            ' it.
            If NoMasterRecordsText IsNot Nothing Then TableView.NoMasterRecordsText = NoMasterRecordsText
            If NoDetailRecordsText IsNot Nothing Then TableView.NoDetailRecordsText = NoDetailRecordsText

            ' Columns are appended in call order: selection checkbox, icon, data columns, filler,
            ' then the edit column; a second call on the same view adds them all again.
            If AddRowSel Then TableView.Columns.Add(New GridClientSelectColumn With {.UniqueName = RowSelKey})

            If AddRowIcon Then
                ' The data source must supply a field named RowIcon with each row's image URL.
                Dim imgColumn As New GridImageColumn With {.UniqueName = RowIconKey, .DataType = GetType(String), .DataImageUrlFields = {RowIconKey},
                                                           .ImageAlign = ImageAlign.Middle, .ImageHeight = 24, .ImageWidth = 24}
                ' The integer becomes a pixel width; zero or less leaves the header width unset.
                If RowIconWidth > 0 Then imgColumn.HeaderStyle.Width = RowIconWidth
                TableView.Columns.Add(imgColumn)
            End If

            ' Every array is indexed by the position in DisplayColNames and needs at least as many
            ' entries; an empty DisplayColNames adds no data columns.
            For i As Integer = 0 To DisplayColNames.GetUpperBound(0)
                Dim col As GridBoundColumn
                ' Any other value, including Nothing or "", is used as-is as the DataFormatString,
                ' for example "{0:C}".
                Select Case DisplayFormat(i)
                    Case "CheckBox"
                        col = New GridCheckBoxColumn
                    Case "Date"
                        ' Dates show as day/month/year with no time part.
                        col = New GridDateTimeColumn With {.DataFormatString = "{0:dd/MM/yyyy}"}
                    Case "Numeric"
                        ' 1234.5 shows as 1,234.5 and 1234 as 1,234, with at most two decimals and
                        ' the group and decimal signs of the current culture.
                        col = New GridNumericColumn With {.DataFormatString = "{0:#,##0.##}"}
                    Case Else
                        col = New GridBoundColumn With {.DataFormatString = DisplayFormat(i)}
                End Select
                col.UniqueName = DisplayColNames(i)
                col.DataField = DisplayColNames(i)
                col.HeaderText = DisplayColCaptions(i)
                ' ReadOnly columns are left out of the grid's edit forms.
                col.ReadOnly = Not EditableCols(i)
                If DisplayColWidth(i) = 0 Then
                    ' Display False still renders the cells and hides them on the client, unlike
                    ' Visible False, which is why client code can still read the value.
                    col.Display = False
                ElseIf DisplayColWidth(i) > 0 Then
                    ' A width of 120 becomes a 120-pixel header; a negative width sets nothing and
                    ' the column sizes freely.
                    col.HeaderStyle.Width = Unit.Pixel(DisplayColWidth(i))
                End If
                TableView.Columns.Add(col)
            Next i

            ' Colonna vuota senza larghezza, prende lo spazio restante (non legata ai dati).
            If AddFiller Then TableView.Columns.Add(New GridBoundColumn With {.UniqueName = RowFillerKey})

            ' Added last, after the filler, so the edit column sits at the right edge.
            If AllowEdit Then TableView.Columns.Add(New GridEditCommandColumn With {.UniqueName = EditColumnKey})
        End Sub

    End Class

End Namespace
