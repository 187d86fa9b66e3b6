' Shows a paged grid of flow log entries that can be filtered by store, by log type group and by
' date range. On the first request Page_Load fills the store combo and stores a default filter in
' ViewState. gridLogs_Init builds the grid's columns through ApplyStile, and
' gridLogs_NeedDataSource uses the stored filter and _intPageNum to load one page. It first
' fetches that page's IDs, then loads those rows, adding an icon column and a filler column.
' gridLogs_ItemDataBound then blanks placeholder dates and marks alert types in red. The apply
' button rebuilds the filter through ApplicaFiltro and rebinds from page 1.
Imports TPSqlServer
Imports TPPosConfigurazioni
Imports TPBase
Imports System.Linq
Imports Telerik.Web.UI
Imports Telerik.Web.UI.GridExcelBuilder
Imports TPCommon

Partial Public Class LogFlussi
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Name shared by the DataTable column holding the icon path, the image column's UniqueName and
    ''' the cell key read in gridLogs_ItemDataBound, so all three must stay equal.
    ''' </summary>
    Public Const RowIconKey As String = "RowIcon"
    ''' <summary>
    ''' Name of the empty trailing column, used both as the DataTable column and as the grid
    ''' column's UniqueName and DataField.
    ''' </summary>
    Public Const RowFillerKey As String = "RowFiller"

    ''' <summary>
    ''' One-based page number passed to GetPageIDs, while the grid's own page index is zero-based;
    ''' e.g. NewPageIndex 2 gives page 3.
    ''' </summary>
    Private _intPageNum As Integer = 1

#Region " Metodi "

    '''<summary>
    ''' Carica la lista dei punti venditaall'interno della relativa drop-down list
    '''</summary>
    '''<date>08/01/2018</date>
    Private Sub FillDropDownPuntiVendita()
        Dim impColumn As MultiColumnComboBoxColumn

        ' The store list is read and bound inside this block, so the data source is bound before
        ' the object is disposed.
        Using objPuntiVendita As New TPAnag.PuntiVendita(My.Settings.DBParams)

            ' Only these three fields are read: IDPV becomes the value of each entry, Descrizione
            ' its text and sort key.
            Dim Fields() As String = {"IDPV", "Codice", "Descrizione"}

            ' aggiunge colonna "Codice"
            impColumn = New MultiColumnComboBoxColumn
            impColumn.Field = "Codice"
            impColumn.Title = "Codice"
            impColumn.Width = "100px"
            ddlFilterPuntiVendita.ColumnsCollection.Add(impColumn)
            ' aggiunge colonna "Descrizione"
            impColumn = New MultiColumnComboBoxColumn
            impColumn.Field = "Descrizione"
            impColumn.Title = "Descrizione"
            impColumn.Width = "300px"
            ddlFilterPuntiVendita.ColumnsCollection.Add(impColumn)

            ' Binding sorts the stores by Descrizione; the second argument passes no filter.
            ddlFilterPuntiVendita.DataSource = objPuntiVendita.ItemList(Fields, Nothing, "Descrizione")
            ddlFilterPuntiVendita.DataValueField = "IDPV"
            ddlFilterPuntiVendita.DataTextField = "Descrizione"
            ' Typed text in the combo searches Descrizione only, not Codice.
            ddlFilterPuntiVendita.FilterFields = "Descrizione"
            ddlFilterPuntiVendita.DataBind()

        End Using

    End Sub

    '''<summary>
    ''' Applica il filtro per ricercare i Log
    '''</summary>
    '''<date>08/01/2018</date>
    Private Sub ApplicaFiltro()
        Dim strFiltro As String
        Dim arrCodiciTipo() As String

        ' Each condition below adds " AND " only when the string already holds one, so any subset
        ' of filters joins correctly and no filter leaves it empty.
        strFiltro = String.Empty

        If Not String.IsNullOrEmpty(ddlFilterPuntiVendita.Value) Then
            If Not String.IsNullOrWhiteSpace(strFiltro) Then strFiltro += " AND "
            ' Single quotes in the value are doubled so the value stays a single quoted SQL
            ' literal.
            strFiltro += String.Concat("IDPV", " = '", ddlFilterPuntiVendita.Value.Trim.Replace("'", "''"), "'")
        End If

        If Not String.IsNullOrEmpty(ddlFilterLogTipo.SelectedValue) Then
            ' Value "1" keeps the import, export, backup, backup-restore and discarded-price
            ' types, the same set as the default filter in Page_Load; "2" keeps only the two
            ' VPN-cancellation types. Any other value adds no type condition.
            Select Case ddlFilterLogTipo.SelectedValue.Trim

                Case "1"
                    If Not String.IsNullOrWhiteSpace(strFiltro) Then strFiltro += " AND "
                    ' ToString("D") writes each enum member as its integer, so the IN list
                    ' compares numeric codes with CodTipo.
                    arrCodiciTipo = {TPPosConfigurazioni.LogFlussi.Tipo.Importazione.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.Esportazione.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.RipristinoBackupPC.ToString("D"),
                                        TPPosConfigurazioni.LogFlussi.Tipo.BackupPC.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.StoricoPrezzi_ScartatiItem.ToString("D")}
                    strFiltro += String.Concat("CodTipo", " IN (", String.Join(",", arrCodiciTipo), ")")

                Case "2"
                    If Not String.IsNullOrWhiteSpace(strFiltro) Then strFiltro += " AND "
                    arrCodiciTipo = {TPPosConfigurazioni.LogFlussi.Tipo.Informativo_CancellazioneFlussoDaVPN_DaFarsi.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.Informativo_CancellazioneFlussoDaVPN_InCorso.ToString("D")}
                    strFiltro += String.Concat("CodTipo", " IN (", String.Join(",", arrCodiciTipo), ")")

            End Select
        End If

        If dtFilterDataInizio.SelectedDate.HasValue Then
            If Not String.IsNullOrWhiteSpace(strFiltro) Then strFiltro += " AND "
            arrCodiciTipo = {TPPosConfigurazioni.LogFlussi.Tipo.Informativo_CancellazioneFlussoDaVPN_DaFarsi.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.Informativo_CancellazioneFlussoDaVPN_InCorso.ToString("D")}
            ' Rows of types other than the VPN-cancellation ones pass this condition whatever
            ' their date; only those two types must have Data on or after the start day, written
            ' as yyyyMMdd.
            strFiltro += String.Concat("(NOT ", "CodTipo", " IN (", String.Join(",", arrCodiciTipo), ") OR ",
                                       "(", "CodTipo", " IN (", String.Join(",", arrCodiciTipo), ") AND ",
                                       "Data", " >= '", dtFilterDataInizio.SelectedDate.Value.ToString("yyyyMMdd"), "'))")
        End If
        If dtFilterDataFine.SelectedDate.HasValue Then
            If Not String.IsNullOrWhiteSpace(strFiltro) Then strFiltro += " AND "
            arrCodiciTipo = {TPPosConfigurazioni.LogFlussi.Tipo.Informativo_CancellazioneFlussoDaVPN_DaFarsi.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.Informativo_CancellazioneFlussoDaVPN_InCorso.ToString("D")}
            ' The same rule as the start date applies here: only the VPN-cancellation types are
            ' limited by the end date, whose whole day is included (before midnight of the next day).
            strFiltro += String.Concat("(NOT ", "CodTipo", " IN (", String.Join(",", arrCodiciTipo), ") OR ",
                                       "(", "CodTipo", " IN (", String.Join(",", arrCodiciTipo), ") AND ",
                                       "Data", " < '", dtFilterDataFine.SelectedDate.Value.AddDays(1).ToString("yyyyMMdd"), "'))")
        End If

        ' Stored in ViewState so later postbacks, such as page changes, keep using this filter in
        ' gridLogs_NeedDataSource.
        ViewState("Filtro") = strFiltro

        ' The data of the new filter starts from page 1, so the pager does as well.
        gridLogs.CurrentPageIndex = 0
        ' Rebind raises NeedDataSource, which reads the filter just stored.
        gridLogs.Rebind()
    End Sub

    Private Sub gridLogs_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles gridLogs.ItemDataBound

        ' Header, footer and pager items also pass through here, and only data rows have the cells
        ' read below.
        If TypeOf e.Item Is GridDataItem Then
            Dim dataItem As GridDataItem = TryCast(e.Item, GridDataItem)

            If dataItem IsNot Nothing Then
                ' The cell holds the date as rendered by the column's dd/MM/yyyy HH:mm:ss format,
                ' so it is parsed back with that pattern; 1/1/1900 stands for no date and is shown
                ' as blank.
                If Date.ParseExact(dataItem("DataFlusso").Text, "dd/MM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) = #1/1/1900# Then
                    dataItem("DataFlusso").Text = String.Empty
                End If

                If Date.ParseExact(dataItem("Data").Text, "dd/MM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) = #1/1/1900# Then
                    dataItem("Data").Text = String.Empty
                End If

                ' The CodTipo column has width 0 and is hidden through Display in ApplyStile, yet
                ' its cell still carries the bound code read here.
                Dim tipoLog As TPPosConfigurazioni.LogFlussi.Tipo = CType(Integer.Parse(dataItem("CodTipo").Text), TPPosConfigurazioni.LogFlussi.Tipo)
                Select Case tipoLog

                    Case TPPosConfigurazioni.LogFlussi.Tipo.Importazione, TPPosConfigurazioni.LogFlussi.Tipo.Esportazione, TPPosConfigurazioni.LogFlussi.Tipo.RipristinoBackupPC, TPPosConfigurazioni.LogFlussi.Tipo.BackupPC, TPPosConfigurazioni.LogFlussi.Tipo.StoricoPrezzi_ScartatiItem
                        dataItem.ForeColor = System.Drawing.Color.Red

                    Case Else
                        ' Controls(0) is the image of the icon column, hidden for types other than
                        ' the alert ones, which have no icon path.
                        dataItem(LogFlussi.RowIconKey).Controls(0).Visible = False

                End Select
            End If
        End If

    End Sub

    Private Sub gridLogs_PageIndexChanged(sender As Object, e As Telerik.Web.UI.GridPageChangedEventArgs) Handles gridLogs.PageIndexChanged

        ' The page number lives only in this field, which starts at 1 on every request, so any
        ' rebind other than a page change loads page 1; applying a filter sets the grid's pager
        ' back to page 1 to match.
        _intPageNum = e.NewPageIndex + 1
    End Sub

    '''<summary>
    ''' Carica i dati della pagina da visualizzare nella griglia 
    '''</summary>
    '''<date>08/01/2018</date>
    Private Sub gridLogs_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles gridLogs.NeedDataSource

        ' Each request creates a new data object for the log table and disposes it after binding.
        Using objLogFlussi As New TPPosConfigurazioni.LogFlussi(My.Settings.DBParams)

            Dim strFiltro As String = Nothing
            ' With no stored filter strFiltro stays Nothing and is passed as such to GetPageIDs
            ' and Count.
            If ViewState("Filtro") IsNot Nothing Then strFiltro = ViewState("Filtro").ToString
            Dim strFiltroAdd As String = String.Empty
            ' The same sort is used to pick the page's IDs and to order the loaded rows, so the
            ' row order matches the page that was chosen.
            Dim sortExpression As String = String.Concat("CodTipo", ",", "Data", ",", "DescrPV")
            ' The rows are fetched in two steps: first the IDs of the rows on the requested page,
            ' then only those rows by an IN list on IDLogFlusso.
            Dim IDs() As String = objLogFlussi.GetPageIDs(_intPageNum, gridLogs.PageSize, strFiltro, sortExpression)
            If (IDs IsNot Nothing) AndAlso IDs.Length > 0 Then
                strFiltroAdd = String.Format("{0} IN ({1})", "IDLogFlusso", String.Join(",", IDs))
            End If
            If String.IsNullOrWhiteSpace(strFiltroAdd) Then
                ' With no IDs the condition matches no row, so an empty page is shown instead of
                ' an unfiltered load.
                strFiltroAdd = "IDLogFlusso = -1"
            End If
            ' The total count under the filter, not the page size, tells the grid how many pages
            ' to show.
            gridLogs.VirtualItemCount = objLogFlussi.Count(strFiltro)
            Dim dt As DataTable = objLogFlussi.ItemList(Nothing, strFiltroAdd, sortExpression)

            dt.Columns.Add(New DataColumn(LogFlussi.RowIconKey, GetType(String)))
            dt.Columns.Add(New DataColumn(LogFlussi.RowFillerKey, GetType(String)))

            ' Only the alert types get an icon path, and every other row keeps a null value that
            ' gridLogs_ItemDataBound pairs with a hidden image.
            For i As Integer = 0 To dt.Rows.Count - 1
                With dt(i)
                    Dim tipoLog As TPPosConfigurazioni.LogFlussi.Tipo = CType(.Item("CodTipo"), TPPosConfigurazioni.LogFlussi.Tipo)
                    Select Case tipoLog

                        Case TPPosConfigurazioni.LogFlussi.Tipo.Importazione, TPPosConfigurazioni.LogFlussi.Tipo.Esportazione, TPPosConfigurazioni.LogFlussi.Tipo.RipristinoBackupPC, TPPosConfigurazioni.LogFlussi.Tipo.BackupPC, TPPosConfigurazioni.LogFlussi.Tipo.StoricoPrezzi_ScartatiItem
                            .Item(LogFlussi.RowIconKey) = "~/Images/Alert24.png"

                    End Select

                    ' The filler column needs a value in each row so its bound cell renders empty.
                    .Item(LogFlussi.RowFillerKey) = String.Empty
                End With
            Next i

            gridLogs.DataSource = dt

        End Using
    End Sub

    Private Sub gridLogs_Init(sender As Object, e As EventArgs) Handles gridLogs.Init
        ' Each array below is read by the same index in ApplyStile, so all four must have the same
        ' length and order.
        Dim DisplayColNames() As String = {"IDLogFlusso",
                                           "CodTipo",
                                           "CodPV",
                                           "DescrPV",
                                           "DescrTipo",
                                           "DataFlusso",
                                           "Data"}
        ' A width of 0 makes ApplyStile hide the column, which hides IDLogFlusso and CodTipo while
        ' keeping them bound.
        Dim DisplayColWidth() As Short = {0, 0, 80, 200, 300, 150, 150}
        Dim DisplayColCaptions() As String = {String.Empty, String.Empty, "Cod. PV", "Descr. PV", "Tipo", "Data Flusso", "Data"}
        Dim DisplayFormat() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "{0:dd/MM/yyyy HH:mm:ss}", "{0:dd/MM/yyyy HH:mm:ss}"}

        ' Adds a 40 pixel icon column before the data columns and a filler column after them.
        ApplyStile(gridLogs, DisplayColNames, DisplayColWidth, DisplayColCaptions, DisplayFormat, True, 40, True)
    End Sub

    ''' <summary>
    ''' Builds the columns of a RadGrid in a fixed order: optional icon column, one bound column per
    ''' entry in DisplayColNames, then an optional filler column.
    ''' </summary>
    Private Sub ApplyStile(ByVal Grid As RadGrid,
                           ByVal DisplayColNames() As String,
                           ByVal DisplayColWidth() As Short,
                           ByVal DisplayColCaptions() As String,
                           ByVal DisplayFormat() As String,
                           Optional ByVal AddRowIcon As Boolean = False,
                           Optional ByVal RowIconWidth As Integer = -1,
                           Optional ByVal AddFiller As Boolean = False)

        ' Columns can be resized by the user without widening the grid, and cell content is
        ' clipped instead.
        Grid.ClientSettings.Resizing.AllowColumnResize = True
        Grid.ClientSettings.Resizing.AllowRowResize = False
        Grid.ClientSettings.Resizing.ResizeGridOnColumnResize = False
        Grid.ClientSettings.Resizing.ClipCellContentOnResize = True
        Grid.ClientSettings.Resizing.EnableRealTimeResize = False
        Grid.ClientSettings.Resizing.AllowResizeToFit = True

        If AddRowIcon Then
            Dim imgColumn As New GridImageColumn
            imgColumn.UniqueName = LogFlussi.RowIconKey
            imgColumn.DataType = GetType(String)
            imgColumn.DataImageUrlFields = {LogFlussi.RowIconKey}
            imgColumn.HeaderText = String.Empty
            imgColumn.Visible = True
            imgColumn.ImageAlign = System.Web.UI.WebControls.ImageAlign.Middle
            imgColumn.ImageHeight = 24
            imgColumn.ImageWidth = 24
            ' With the default RowIconWidth of -1 this width is set to -1.
            imgColumn.HeaderStyle.Width = RowIconWidth
            Grid.MasterTableView.Columns.Add(imgColumn)
        End If

        ' DisplayColWidth and DisplayColCaptions are indexed up to the last name, so they must be
        ' at least as long as DisplayColNames.
        For i As Integer = 0 To DisplayColNames.GetUpperBound(0)
            Dim boundColumn As New GridBoundColumn
            boundColumn.UniqueName = DisplayColNames(i)
            boundColumn.DataField = DisplayColNames(i)
            boundColumn.Visible = True
            ' When DisplayFormat is Nothing or empty no format is set, and otherwise it must have
            ' an entry for each column.
            If DisplayFormat IsNot Nothing AndAlso DisplayFormat.Length > 0 Then boundColumn.DataFormatString = DisplayFormat(i)
            boundColumn.HeaderText = DisplayColCaptions(i)
            ' Display False hides the column, while Visible stays True, so the column is still
            ' created and bound.
            If DisplayColWidth(i) = 0 Then
                boundColumn.Display = False
            End If
            boundColumn.HeaderStyle.Width = DisplayColWidth(i)
            Grid.MasterTableView.Columns.Add(boundColumn)
        Next i

        ' The filler column has no width, so it takes up the space the sized columns leave free.
        If AddFiller Then
            Dim fillerColumn As New GridBoundColumn
            fillerColumn.UniqueName = LogFlussi.RowFillerKey
            fillerColumn.DataField = LogFlussi.RowFillerKey
            fillerColumn.HeaderText = String.Empty
            fillerColumn.Visible = True
            Grid.MasterTableView.Columns.Add(fillerColumn)
        End If

    End Sub

#End Region

#Region " Eventi "

    Protected Sub btnFilterApply_Click(sender As Object, e As EventArgs) Handles btnFilterApply.Click
        ApplicaFiltro()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The combo, the date pickers and the default filter are set only on the first request, so
        ' postbacks keep the user's choices and the filter in ViewState.
        If Not IsPostBack Then
            FillDropDownPuntiVendita()

            dtFilterDataInizio.SelectedDate = Nothing
            dtFilterDataFine.SelectedDate = Nothing

            Dim arrTipiLogDaVisualizzare() As String = {TPPosConfigurazioni.LogFlussi.Tipo.Importazione.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.Esportazione.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.RipristinoBackupPC.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.BackupPC.ToString("D"), TPPosConfigurazioni.LogFlussi.Tipo.StoricoPrezzi_ScartatiItem.ToString("D")}
            ' The first load shows only the alert types, the same set that ApplicaFiltro uses for
            ' type group "1".
            ViewState("Filtro") = String.Concat("CodTipo", " IN (", String.Join(",", arrTipiLogDaVisualizzare), ")")
        End If

    End Sub

#End Region

End Class
