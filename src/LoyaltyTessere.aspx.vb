' Lists loyalty cards in a paged Telerik grid, with a balance subgrid per card, and also lets the
' user replace a card, add manual points and export the filtered list to Excel. Page_Init stores
' the user id and language in ViewState. The first Page_Load localises the labels, fills the
' dropdowns and calls ApplicaFiltro. ApplicaFiltro builds a WHERE-style filter string and keeps it
' in ViewState("Filtro") with the page number in ViewState("GridPageNum"). NeedDataSource and the
' export both read that saved filter, so the grid and the Excel file show the same rows. Each
' action reports its outcome through ShowDialog, and the shared balances object opened during
' detail binding is disposed in Page_Unload.
Imports System.Globalization
Imports Telerik.Web.UI
Imports System.Data
Imports TPAnag.TessereFid
Imports TPSqlServer

Public Class LoyaltyTessere
    Inherits Page

    ''' <summary>
    ''' One helper per page instance; it supplies the session data, localised strings and
    ''' point-of-sale visibility used by every handler below.
    ''' </summary>
    Private _PageMethods As New PageMethods
    ''' <summary>
    ''' Created lazily by rgTessere_DetailTableDataBind, so every detail table expanded in the same
    ''' request reuses one instance; Page_Unload disposes it.
    ''' </summary>
    Private _AccumulatoreSaldi As TPFidelity.AccumulatoreFidelity_Saldi

    ''' <summary>
    ''' Picks the icon that ShowDialog shows beside the message.
    ''' </summary>
    Private Enum MsgType
        Info = 0
        [Error] = 1
        Warning = 2
    End Enum

#Region "Public Properties"

    ''' <summary>
    ''' Kept in ViewState so it survives postbacks; if the key is missing, the late-bound Nothing
    ''' converts to 0. Page_Init overwrites it on every request anyway.
    ''' </summary>
    Public Property IDUtente As Integer
        Get
            Return ViewState("IDUtene")
        End Get
        Set(value As Integer)
            ViewState("IDUtene") = value
        End Set
    End Property

    ''' <summary>
    ''' Same ViewState pattern as IDUtente; a missing key yields 0.
    ''' </summary>
    Public Property LinguaUtente As Short
        Get
            Return ViewState("LinguaUtene")
        End Get
        Set(value As Short)
            ViewState("LinguaUtene") = value
        End Set
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Fills the card category filter with the id as value and Descrizione as visible text, sorted
    ''' by Descrizione; ApplicaFiltro later parses the selected id as an integer.
    ''' </summary>
    Private Sub FillDDLFilterCategorieTessFid()
        Using oCategorieTessFid As New TPFidelity.CategorieTessFid(My.Settings.DBParams)
            Dim oFields() As String = Nothing
            ReDim oFields(2)
            oFields(0) = "IDCategoriaTessFid"
            oFields(1) = "Codice"
            oFields(2) = "Descrizione"

            ddlFilterCategoriaFid.DataValueField = "IDCategoriaTessFid"
            ddlFilterCategoriaFid.DataTextField = "Descrizione"
            ddlFilterCategoriaFid.DataSource = oCategorieTessFid.ItemList(oFields, Nothing, "Descrizione")
            ddlFilterCategoriaFid.DataBind()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern as the category filter, for card circuits; the value must be an integer id
    ''' because ApplicaFiltro parses it.
    ''' </summary>
    Private Sub FillDDLFilterCircuitiTessFid()
        Using oCircuitiTessFid As New TPFidelity.CircuitiTessFid(My.Settings.DBParams)
            Dim oFields() As String = Nothing
            ReDim oFields(2)
            oFields(0) = "IDCircuitoTessFid"
            oFields(1) = "Codice"
            oFields(2) = "Descrizione"

            ddlFilterCircuitoFid.DataValueField = "IDCircuitoTessFid"
            ddlFilterCircuitoFid.DataTextField = "Descrizione"
            ddlFilterCircuitoFid.DataSource = oCircuitiTessFid.ItemList(oFields, Nothing, "Descrizione")
            ddlFilterCircuitoFid.DataBind()
        End Using
    End Sub

    ''' <summary>
    ''' Loads the points of sale once and binds the same DataTable to both the grid filter and the
    ''' manual points dialog, so the two lists always offer the same choices.
    ''' </summary>
    Private Sub FillDDLFilterPuntiVendita()
        Using oPuntiVendita As New TPAnag.PuntiVendita(My.Settings.DBParams)
            Dim oFields() As String = Nothing
            ReDim oFields(1)
            oFields(0) = oPuntiVendita.Fields.IDPV
            oFields(1) = oPuntiVendita.Fields.Descrizione
            Dim oFilter As String = Nothing

            ' Restricts the list to the points of sale the session may see; a null or empty array
            ' adds no restriction, so every point of sale is listed. For example, ids 3 and 8 give
            ' "<IDPV field> IN (3,8)".
            Dim arrIDPV As String() = _PageMethods.GetIDPVVisioneDati(Session)
            If arrIDPV IsNot Nothing AndAlso arrIDPV.Length > 0 Then
                oFilter = String.Concat(oPuntiVendita.Fields.IDPV, " IN (", String.Join(",", arrIDPV), ")")
            End If

            Dim dt As DataTable = oPuntiVendita.ItemList(oFields, oFilter, oPuntiVendita.Fields.Descrizione)

            ddlFilterPuntiVendita.DataValueField = oPuntiVendita.Fields.IDPV
            ddlFilterPuntiVendita.DataTextField = oPuntiVendita.Fields.Descrizione

            ddlFilterPuntiVendita.DataSource = dt
            ddlFilterPuntiVendita.DataBind()

            ddlManualPointsPuntiVendita.DataValueField = oPuntiVendita.Fields.IDPV
            ddlManualPointsPuntiVendita.DataTextField = oPuntiVendita.Fields.Descrizione

            ddlManualPointsPuntiVendita.DataSource = dt
            ddlManualPointsPuntiVendita.DataBind()
        End Using
    End Sub

    ''' <summary>
    ''' Fills the collection dropdown of the manual points dialog, ordered by start date descending
    ''' so the newest collection comes first; picking one triggers
    ''' ddlManualPointsRaccolte_SelectedIndexChanged.
    ''' </summary>
    Private Sub FillDDLRaccolte()
        Dim oFields() As String
        ReDim oFields(1)
        oFields(0) = "IDRaccoltaFid"
        oFields(1) = "FullDescr"

        Using oRaccolte As New TPFidelity.RaccolteFid(My.Settings.DBParams)
            ddlManualPointsRaccolte.DataValueField = "IDRaccoltaFid"
            ddlManualPointsRaccolte.DataTextField = "FullDescr"
            ddlManualPointsRaccolte.DataSource = oRaccolte.ItemList(oFields, Nothing, String.Format("{0} DESC", oRaccolte.Fields.DataInizio))
            ddlManualPointsRaccolte.DataBind()
        End Using
    End Sub

    ''' <summary>
    ''' Reloads the accumulator dropdown for the chosen collection and only then enables it. For
    ''' example, selecting value "7" gives the filter "&lt;IDRaccoltaFid field&gt; = 7". A
    ''' non-integer value makes Integer.Parse throw before the query is built.
    ''' </summary>
    Private Sub ddlManualPointsRaccolte_SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs) Handles ddlManualPointsRaccolte.SelectedIndexChanged
        Dim oFields() As String
        ReDim oFields(1)
        oFields(0) = "IDAccumulatoreFid"
        oFields(1) = "Descrizione"

        Using oAccumulatori As New TPFidelity.AccumulatoriFidelity(My.Settings.DBParams)
            Dim oFilter As String = String.Format(CultureInfo.InvariantCulture, "{0} = {1}", oAccumulatori.Fields.IDRaccoltaFid, Integer.Parse(e.Value, CultureInfo.InvariantCulture))

            ddlManualPointsAccumulatori.DataValueField = "IDAccumulatoreFid"
            ddlManualPointsAccumulatori.DataTextField = "Descrizione"
            ddlManualPointsAccumulatori.DataSource = oAccumulatori.ItemList(oFields, oFilter, oAccumulatori.Fields.Descrizione)
            ddlManualPointsAccumulatori.DataBind()
            ddlManualPointsAccumulatori.Enabled = True
        End Using
    End Sub

    ''' <summary>
    ''' Builds the card filter from the visible points of sale plus every non-empty filter field,
    ''' joined with AND. An empty field adds nothing. The result is stored for
    ''' rgTessere_NeedDataSource and the Excel export.
    ''' </summary>
    Private Sub ApplicaFiltro()
        'eseguo il filtro sulle tessere fidelity.
        Dim oFilter As String = Nothing

        ' The point-of-sale restriction always comes first, so any user-entered filter can only
        ' narrow it further.
        Dim arrIDPV As String() = _PageMethods.GetIDPVVisioneDati(Session)
        If arrIDPV IsNot Nothing AndAlso arrIDPV.Length > 0 Then
            oFilter = String.Concat("IDPV", " IN (", String.Join(",", arrIDPV), ")")
        End If

        If Not String.IsNullOrWhiteSpace(txtFilterCodTessera.Text) Then
            ' The AND is only added once something is already in the filter, so the first
            ' condition never starts with a stray AND.
            If Not String.IsNullOrWhiteSpace(oFilter) Then oFilter = String.Concat(oFilter, " AND ")
            ' The card code is matched exactly unless it contains "*". Each "*" becomes the SQL
            ' "%" wildcard, and single quotes are doubled so the value stays inside its literal.
            ' For example, "AB*" gives "Codice LIKE 'AB%'".
            If txtFilterCodTessera.Text.Contains("*") Then
                oFilter = String.Concat(oFilter, "Codice", " LIKE '", txtFilterCodTessera.Text.Replace("*", "%").Replace("'", "''"), "'")
            Else
                oFilter = String.Concat(oFilter, "Codice", " = '", txtFilterCodTessera.Text.Replace("'", "''"), "'")
            End If
        End If

        If Not String.IsNullOrWhiteSpace(txtFilterNome.Text) Then
            If Not String.IsNullOrWhiteSpace(oFilter) Then oFilter = String.Concat(oFilter, " AND ")
            ' Unlike the card code, a name without "*" is matched as a substring. For example,
            ' "O'Neil" gives "Nome LIKE '%O''Neil%'", while "Ma*" gives "Nome LIKE 'Ma%'".
            If txtFilterNome.Text.Contains("*") Then
                oFilter = String.Concat(oFilter, "Nome", " LIKE '", txtFilterNome.Text.Replace("*", "%").Replace("'", "''"), "'")
            Else
                oFilter = String.Concat(oFilter, "Nome", " LIKE '%", txtFilterNome.Text.Replace("'", "''"), "%'")
            End If
        End If

        If Not String.IsNullOrWhiteSpace(txtFilterCognome.Text) Then
            If Not String.IsNullOrWhiteSpace(oFilter) Then oFilter = String.Concat(oFilter, " AND ")
            ' Surname uses the same rules as the first name: "*" becomes "%", and without a star
            ' the value is wrapped in % on both sides.
            If txtFilterCognome.Text.Contains("*") Then
                oFilter = String.Concat(oFilter, "Cognome", " LIKE '", txtFilterCognome.Text.Replace("*", "%").Replace("'", "''"), "'")
            Else
                oFilter = String.Concat(oFilter, "Cognome", " LIKE '%", txtFilterCognome.Text.Replace("'", "''"), "%'")
            End If
        End If

        ' The selected id is parsed to Integer and formatted again with the invariant culture. A
        ' non-numeric value therefore throws a FormatException instead of being appended, and only
        ' plain digits reach the string.
        If Not String.IsNullOrEmpty(ddlFilterCategoriaFid.SelectedValue) Then
            If Not String.IsNullOrWhiteSpace(oFilter) Then oFilter = String.Concat(oFilter, " AND ")
            oFilter = String.Concat(oFilter, "CodCatTessFid", " = ", Integer.Parse(ddlFilterCategoriaFid.SelectedValue, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
        End If

        If Not String.IsNullOrEmpty(ddlFilterCircuitoFid.SelectedValue) Then
            If Not String.IsNullOrWhiteSpace(oFilter) Then oFilter = String.Concat(oFilter, " AND ")
            oFilter = String.Concat(oFilter, "CodCircuitoTessFid", " = ", Integer.Parse(ddlFilterCircuitoFid.SelectedValue, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
        End If

        ' This narrows the visible points of sale to one. For example, a session restriction plus
        ' a chosen id of 5 gives "IDPV IN (3,5,8) AND IDPV = 5".
        If Not String.IsNullOrEmpty(ddlFilterPuntiVendita.SelectedValue) Then
            If Not String.IsNullOrWhiteSpace(oFilter) Then oFilter = String.Concat(oFilter, " AND ")
            oFilter = String.Concat(oFilter, "IDPV", " = ", Integer.Parse(ddlFilterPuntiVendita.SelectedValue, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
        End If

        ' A new filter may match fewer pages than the current one, so paging restarts from the
        ' first page, in GridPageNum and in the grid's pager. NeedDataSource reads GridPageNum and
        ' Filtro back during the Rebind.
        ViewState("GridPageNum") = 1
        rgTessere.CurrentPageIndex = 0
        ViewState("Filtro") = oFilter
        rgTessere.Rebind()
    End Sub

    ''' <summary>
    ''' Blanks any date cell whose value equals 1 January 1900. The ParseExact formats must match
    ''' the display formats set in rgTessere_Init, or parsing throws; change them together.
    ''' </summary>
    Private Sub rgTessere_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rgTessere.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim dataBoundItem As GridDataItem = TryCast(e.Item, GridDataItem)
            ' The detail table is recognised by its name, which rgTessere_DetailTableDataBind also
            ' compares against the AccumulatoreFidelity_Saldo type name. Every other data row
            ' belongs to the master card table.
            Select Case dataBoundItem.OwnerTableView.Name
                Case GetType(TPFidelity.AccumulatoreFidelity_Saldo).Name
                    If Date.ParseExact(dataBoundItem("DataPrimaSpesa").Text, "dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture).Equals(New Date(1900, 1, 1)) Then
                        dataBoundItem("DataPrimaSpesa").Text = String.Empty
                    End If
                    If Date.ParseExact(dataBoundItem("DataUltimaSpesa").Text, "dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture).Equals(New Date(1900, 1, 1)) Then
                        dataBoundItem("DataUltimaSpesa").Text = String.Empty
                    End If
                Case Else
                    If Date.ParseExact(dataBoundItem("DataNascita").Text, "dd/MM/yyyy", CultureInfo.InvariantCulture).Equals(New Date(1900, 1, 1)) Then
                        dataBoundItem("DataNascita").Text = String.Empty
                    End If
                    If Date.ParseExact(dataBoundItem("DataUltimaSpesa").Text, "dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture).Equals(New Date(1900, 1, 1)) Then
                        dataBoundItem("DataUltimaSpesa").Text = String.Empty
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Stores a one-based page number for NeedDataSource. For example, clicking the third pager
    ''' page gives NewPageIndex 2 and stores 3.
    ''' </summary>
    Private Sub rgTessere_PageIndexChanged(sender As Object, e As GridPageChangedEventArgs) Handles rgTessere.PageIndexChanged
        ViewState("GridPageNum") = e.NewPageIndex + 1
    End Sub

    ''' <summary>
    ''' Uses custom paging. It first asks for only the card ids on the requested page, then loads
    ''' full rows for just those ids. VirtualItemCount is set from the count of the whole filtered
    ''' set, so the pager shows the right number of pages.
    ''' </summary>
    Private Sub rgTessere_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles rgTessere.NeedDataSource
        'determino filtro solo su punti vendita dell'utente e filtro aggiuntivo.
        Dim oFilter As String = Nothing
        If ViewState("Filtro") IsNot Nothing Then oFilter = ViewState("Filtro").ToString()

        'carico le tessere fidelity.
        Dim strID As String = _PageMethods.GetStringID(Application)
        Dim oFilterID As String = String.Empty
        Dim pageNum As Integer = 1
        ' Without a stored page, for example on a request where ApplicaFiltro has not run, the
        ' first page is loaded.
        If ViewState("GridPageNum") IsNot Nothing Then pageNum = ViewState("GridPageNum")
        Using oTessereFid As New TPFidelity.TessereFid(My.Settings.DBParams, strID)
            Dim arrID As System.Collections.ObjectModel.Collection(Of Integer)
            arrID = oTessereFid.GetPageIDs(pageNum, rgTessere.PageSize, oFilter, Nothing)

            ' For example, ids 5, 9 and 12 give "<IDTessFid field> IN (5,9,12)".
            If arrID IsNot Nothing AndAlso arrID.Count > 0 Then
                oFilterID = String.Format("{0} IN ({1})", oTessereFid.Fields.IDTessFid, String.Join(Of Integer)(",", arrID))
            End If

            ' An empty page would leave an empty "IN ()" list, which is not valid SQL, so a single
            ' equality on -1 is used instead.
            If String.IsNullOrWhiteSpace(oFilterID) Then
                oFilterID = String.Concat(oTessereFid.Fields.IDTessFid, " = -1")
            End If

            ' The count uses the full filter, not the page ids, because the pager needs the total
            ' number of matching cards.
            rgTessere.VirtualItemCount = oTessereFid.Count(oFilter)
            rgTessere.DataSource = oTessereFid.ItemList(Nothing, oFilterID, oTessereFid.Fields.Codice, IDUtente)
        End Using
    End Sub

    ''' <summary>
    ''' Fills the balance subgrid of an expanded card. The parent row's IDTessFid data key picks
    ''' that card's balances, read through the shared _AccumulatoreSaldi.
    ''' </summary>
    Private Sub rgTessere_DetailTableDataBind(sender As Object, e As GridDetailTableDataBindEventArgs) Handles rgTessere.DetailTableDataBind
        'riempio i subislti.
        Dim dataItem As GridDataItem = e.DetailTableView.ParentItem
        Dim oFilter As String

        Select Case e.DetailTableView.Name
            Case GetType(TPFidelity.AccumulatoreFidelity_Saldo).Name
                ' Created only once per request. This works because Page_Unload, not this handler,
                ' disposes it.
                If _AccumulatoreSaldi Is Nothing Then _AccumulatoreSaldi = New TPFidelity.AccumulatoreFidelity_Saldi(My.Settings.DBParams)
                oFilter = String.Concat(_AccumulatoreSaldi.Fields.IDTessFid, " = ", dataItem.GetDataKeyValue(_AccumulatoreSaldi.Fields.IDTessFid).ToString())

                e.DetailTableView.DataSource = _AccumulatoreSaldi.ItemList(Nothing, oFilter, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Sets up master and detail column layouts before the grid binds. Each array holds one entry
    ''' per column, in the same order as aFields; a width of 0 is given to the id columns.
    ''' </summary>
    Private Sub rgTessere_Init(sender As Object, e As EventArgs) Handles rgTessere.Init
        'faccio customizzazione griglia.
        TPTelerikWebCode.RadGridLayout.Customize(rgTessere)

        'carico lo stile delle colonne.
        Dim aLingua = _PageMethods.GetLinguaUtente(Session)
        Dim aFields As String() = {"IDTessFid", "Codice", "Cognome", "Nome", "DataNascita", "FullDescrPV", "DataUltimaSpesa", "DescrStatoTessFid", "DescrCatTessFid", "DescrCircuitoTessFid", "CodTessFidMadre"}
        Dim aWidths As Int16() = {0, 120, 200, 200, 125, 250, 125, 150, 150, 150, 120}
        Dim aLabels As String() = {String.Empty, _PageMethods.GetLocString(10000004, aLingua, Session), _PageMethods.GetLocString(10000005, aLingua, Session), _PageMethods.GetLocString(10000006, aLingua, Session), _PageMethods.GetLocString(10000007, aLingua, Session), _PageMethods.GetLocString(10000008, aLingua, Session), _PageMethods.GetLocString(10000009, aLingua, Session), _PageMethods.GetLocString(10000010, aLingua, Session), _PageMethods.GetLocString(10000011, aLingua, Session), _PageMethods.GetLocString(10000012, aLingua, Session), _PageMethods.GetLocString(10000013, aLingua, Session)}
        ' These display formats decide the text that rgTessere_ItemDataBound parses with
        ' ParseExact, so the two must stay in step.
        Dim aLabelFormats As String() = {String.Empty, String.Empty, String.Empty, String.Empty, "{0:dd/MM/yyyy}", String.Empty, "{0:dd/MM/yyyy HH:mm}", String.Empty, String.Empty, String.Empty, String.Empty}
        Dim aAllowEdit As Boolean() = {False, False, False, False, False, False, False, False, False, False, False}
        Dim aNoRecordsText As String = Nothing
        TPTelerikWebCode.RadGridLayout.ApplyStile(rgTessere.MasterTableView, aFields, aWidths, aLabels, aLabelFormats, aAllowEdit, _
                                                  False, -1, True, True, True, 20, True, aNoRecordsText, _
                                                  Nothing, False, False)

        'sottogriglia
        aFields = {"IDSaldoAccumulatoreTessFid", "IDTessFid", "DescrRaccoltaFid", "DescrAccumulatoreFid", "FLSaldoCasse", "DataPrimaSpesa", "DataUltimaSpesa", "SaldoInternoTotale", "SaldoManualeTotale", "SaldoCircolaritaTotale", "SaldoPrenotatiTotale", "SaldoUtilizzatiTotale", "SaldoTotaleTessera"}
        aWidths = {0, 0, 150, 150, 50, 125, 125, 90, 90, 90, 90, 90, 90}
        aLabels = {String.Empty, String.Empty, _PageMethods.GetLocString(10000020, aLingua, Session), _PageMethods.GetLocString(10000021, aLingua, Session), _PageMethods.GetLocString(10000022, aLingua, Session), _PageMethods.GetLocString(10000023, aLingua, Session), _PageMethods.GetLocString(10000009, aLingua, Session), _PageMethods.GetLocString(10000024, aLingua, Session), _PageMethods.GetLocString(10000025, aLingua, Session), _PageMethods.GetLocString(10000026, aLingua, Session), _PageMethods.GetLocString(10000027, aLingua, Session), _PageMethods.GetLocString(10000028, aLingua, Session), _PageMethods.GetLocString(10000029, aLingua, Session)}
        aLabelFormats = {String.Empty, String.Empty, String.Empty, String.Empty, "CheckBox", "{0:dd/MM/yyyy HH:mm}", "{0:dd/MM/yyyy HH:mm}", "Numeric", "Numeric", "Numeric", "Numeric", "Numeric", "Numeric", "Numeric"}
        aAllowEdit = {False, False, False, False, False, False, False, False, False, False, False, False, False}
        aNoRecordsText = Nothing
        TPTelerikWebCode.RadGridLayout.ApplyStile(rgTessere.MasterTableView.DetailTables(0), aFields, aWidths, aLabels, aLabelFormats, aAllowEdit, _
                                                  False, -1, True, False, False, 20, True, aNoRecordsText, _
                                                  "Nessun Saldo Tessera.", False, False)
    End Sub

    ''' <summary>
    ''' Sets every cell of the third exported column, index 2, to the Excel text format "@". Values
    ''' such as card codes then stay text and keep their leading zeros instead of being read as
    ''' numbers.
    ''' </summary>
    Private Sub rgTessere_InfrastructureExporting(sender As Object, e As GridInfrastructureExportingEventArgs) Handles rgTessere.InfrastructureExporting
        'scrivo le tessere come testo.
        For Each cell As Telerik.Web.UI.ExportInfrastructure.Cell In e.ExportStructure.Tables(0).Columns(2).Cells
            'qui devo forzarlo altrimenti perde gli zeri non significativi
            cell.Format = "\@"
        Next
    End Sub

    ''' <summary>
    ''' Shows the shared message window with the message and an icon matching MessageType. The
    ''' window is 60 pixels wider than the text, so a MessageWidth of 300 gives 360.
    ''' VisibleOnPageLoad opens it when the response reaches the browser.
    ''' </summary>
    Private Sub ShowDialog(Message As String, MessageWidth As Short, MessageType As MsgType, DialogHeight As Integer)
        lblDlgMsg.Text = Message
        Select Case MessageType
            Case MsgType.Info
                imgDlgMsg.ImageUrl = "~/Images/Dialogs/Info48.png"
            Case MsgType.Warning
                imgDlgMsg.ImageUrl = "~/Images/Dialogs/Warning48.png"
            Case MsgType.Error
                imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
        End Select
        rwDlgMsg.Width = 60 + MessageWidth
        rwDlgMsg.Height = DialogHeight
        rwDlgMsg.VisibleOnPageLoad = True
    End Sub

    ''' <summary>
    ''' Checks in order that a card code was entered, that it exists and that the card is active.
    ''' Each failure shows its message and stops, and only then are points assigned.
    ''' </summary>
    Private Sub rbManualPointConfirm_Click(sender As Object, e As EventArgs) Handles rbManualPointConfirm.Click
        Dim aLingua = _PageMethods.GetLinguaUtente(Session)
        ' Page_Load has already reset this field to "0" for this request; here it is set to "2"
        ' for this dialog's postback.
        hfCodOperazione.Value = "2"

        If String.IsNullOrEmpty(txtManualPointsCardCode.Text.Trim()) Then
            ShowDialog(_PageMethods.GetLocString(20000015, aLingua, Session), _PageMethods.GetLocStringWidth(20000015, aLingua, Session), MsgType.Error, 130)
            Exit Sub
        End If

        Dim tessera As TPFidelity.TessereFid.TesseraFid
        ' The id string passed to TessereFid and LogicaGestFid here comes from the loyalty
        ' configuration, not from GetStringID as in the other handlers.
        Dim strID As String = _PageMethods.GetConfigurazioni(Application).GetConfValBinary(TPPosConfigurazioni.Configurazioni.TipoConf.LoyaltyConf, 1)
        Using oTessereFid As New TPFidelity.TessereFid(My.Settings.DBParams, strID)
            ' GetItemID returns -1 when no card has this code; only the ID is filled at this
            ' point, and GetItem then replaces the whole value.
            tessera.ID = oTessereFid.GetItemID(txtManualPointsCardCode.Text.Trim())

            If tessera.ID.Equals(-1) Then
                ShowDialog(String.Format(_PageMethods.GetLocString(20000010, aLingua, Session), txtManualPointsCardCode.Text.Trim()), _PageMethods.GetLocStringWidth(20000010, aLingua, Session), MsgType.Error, 155)
                Exit Sub
            End If

            tessera = oTessereFid.GetItem(tessera.ID, IDUtente)

            'la tessera deve essere attiva.
            If tessera.Stato <> TPFidelity.TessereFid.Stato.Attiva Then
                ShowDialog(_PageMethods.GetLocString(20000016, aLingua, Session), _PageMethods.GetLocStringWidth(20000016, aLingua, Session), MsgType.Error, 130)
                Exit Sub
            End If
        End Using

        Dim logicaGestFid As New TPFidelity.LogicaGestFid(My.Settings.DBParams, strID)
        Dim idPV As Integer = -1
        Dim idAccumulatore As Integer = -1
        Dim punti As Integer = 0
        ' A dropdown with no selection is passed as -1, and an empty points box as 0. Rejecting
        ' these values is left to AssegnaPuntiManuali, which reports it through its result.
        If Not String.IsNullOrEmpty(ddlManualPointsPuntiVendita.SelectedValue) Then idPV = Integer.Parse(ddlManualPointsPuntiVendita.SelectedValue)
        If Not String.IsNullOrEmpty(ddlManualPointsAccumulatori.SelectedValue) Then idAccumulatore = Integer.Parse(ddlManualPointsAccumulatori.SelectedValue)
        If numManualPointsPunti.Value.HasValue Then punti = CInt(numManualPointsPunti.Value.Value)

        ' Each result maps to its localised message. Any result not listed falls into Case Else
        ' and shows no dialog.
        Select Case logicaGestFid.AssegnaPuntiManuali(tessera.ID, idAccumulatore, idPV, punti, txtManualPointsNota.Text.Trim())
            Case TPFidelity.LogicaGestFid.AssegnazionePuntiManualiResult.TesseraNonTrovata
                'caso: tessera no trovata.
                ShowDialog(_PageMethods.GetLocString(20000018, aLingua, Session), _PageMethods.GetLocStringWidth(20000018, aLingua, Session), MsgType.Error, 130)
            Case TPFidelity.LogicaGestFid.AssegnazionePuntiManualiResult.AccumulatoreScanduto
                'caso: accumulatore scaduto.
                ShowDialog(_PageMethods.GetLocString(20000019, aLingua, Session), _PageMethods.GetLocStringWidth(20000019, aLingua, Session), MsgType.Error, 130)
            Case TPFidelity.LogicaGestFid.AssegnazionePuntiManualiResult.PuntiNonOK
                'caso: punti inferiore a zero.
                ShowDialog(_PageMethods.GetLocString(20000020, aLingua, Session), _PageMethods.GetLocStringWidth(20000020, aLingua, Session), MsgType.Error, 130)
            ' Only on success are the card code, points, note and all three dropdowns cleared, and
            ' focus returns to the card code for the next entry.
            Case TPFidelity.LogicaGestFid.AssegnazionePuntiManualiResult.OK
                'caso: ok.
                ShowDialog(_PageMethods.GetLocString(20000017, aLingua, Session), _PageMethods.GetLocStringWidth(20000017, aLingua, Session), MsgType.Info, 130)
                'svuoto look-up.
                txtManualPointsCardCode.Text = String.Empty
                numManualPointsPunti.Value = 0
                txtManualPointsNota.Text = String.Empty
                ddlManualPointsPuntiVendita.ClearSelection()
                ddlManualPointsRaccolte.ClearSelection()
                ddlManualPointsAccumulatori.ClearSelection()
                txtManualPointsCardCode.Focus()
            Case Else
                'caso: errore generico.
        End Select
    End Sub

    ''' <summary>
    ''' Calls TessereFid.Replace with the trimmed old and new card codes and the user id, then maps
    ''' each ReplaceResult to its localised message. Not-found results put the offending code into
    ''' the message.
    ''' </summary>
    Private Sub rbReplaceConfirm_Click(sender As Object, e As EventArgs) Handles rbReplaceConfirm.Click
        Dim aLingua = _PageMethods.GetLinguaUtente(Session)
        Dim strID As String = _PageMethods.GetStringID(Application)
        Using oTessereFid As New TPFidelity.TessereFid(My.Settings.DBParams, strID)
            Try
                ' Any exception from Replace or the dialogs skips the rest of the Try and goes to
                ' the generic error path below.
                Select Case oTessereFid.Replace(txtOldCardCode.Text.Trim(), txtNewCardCode.Text.Trim(), IDUtente, Nothing)
                    Case TPFidelity.TessereFid.ReplaceResult.NoCardReplace
                        'caso: blocco tessera madre; 
                        ShowDialog(_PageMethods.GetLocString(20000007, aLingua, Session), _PageMethods.GetLocStringWidth(20000007, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.CardReplaceLimitExceed
                        'caso: sostituzione tessera madre superato limite.
                        ShowDialog(_PageMethods.GetLocString(20000008, aLingua, Session), _PageMethods.GetLocStringWidth(20000008, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.CardReplaceBlackListed
                        'caso: sostituzione tessera da blacklisted.
                        ShowDialog(_PageMethods.GetLocString(20000009, aLingua, Session), _PageMethods.GetLocStringWidth(20000009, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.OldCardNotFound
                        'caso: vecchia tessera non trovata.
                        ShowDialog(String.Format(_PageMethods.GetLocString(20000010, aLingua, Session), txtOldCardCode.Text.Trim()), _PageMethods.GetLocStringWidth(20000010, aLingua, Session), MsgType.Error, 155)
                    Case TPFidelity.TessereFid.ReplaceResult.OldCardInError
                        'caso: vecchia tessera non valida.
                        ShowDialog(_PageMethods.GetLocString(20000011, aLingua, Session), _PageMethods.GetLocStringWidth(20000011, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.NewCardNotFound
                        'caso: nuova tessera non trovata.
                        ShowDialog(String.Format(_PageMethods.GetLocString(20000010, aLingua, Session), txtNewCardCode.Text.Trim()), _PageMethods.GetLocStringWidth(20000010, aLingua, Session), MsgType.Error, 155)
                    Case TPFidelity.TessereFid.ReplaceResult.NewCardInError
                        'caso: nuova tessera non attiva.
                        ShowDialog(_PageMethods.GetLocString(20000012, aLingua, Session), _PageMethods.GetLocStringWidth(20000012, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.NewCardAssigned
                        'caso: nuova tessera con accumulatori ancora validi.
                        ShowDialog(_PageMethods.GetLocString(20000013, aLingua, Session), _PageMethods.GetLocStringWidth(20000013, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.NewCardAlreadyAssigned
                        'caso: tessera già assegnata a cliente.
                        ShowDialog(_PageMethods.GetLocString(20000014, aLingua, Session), _PageMethods.GetLocStringWidth(20000014, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.GenericError
                        'caso: errore generico.
                        ShowDialog(_PageMethods.GetLocString(20000006, aLingua, Session), _PageMethods.GetLocStringWidth(20000006, aLingua, Session), MsgType.Error, 130)
                    Case TPFidelity.TessereFid.ReplaceResult.OK
                        'caso: ok.
                        'scrivo un messaggio che informa della sostituzione avvenuta.
                        ShowDialog(String.Format(_PageMethods.GetLocString(20000005, aLingua, Session), txtOldCardCode.Text.Trim(), txtNewCardCode.Text.Trim()), _PageMethods.GetLocStringWidth(20000005, aLingua, Session), MsgType.Info, 155)
                        'svuoto la texbox.
                        txtOldCardCode.Text = String.Empty
                        txtNewCardCode.Text = String.Empty
                        txtOldCardCode.Focus()
                    Case Else
                        'caso: errore generico.
                End Select

                ' Set to "1" after any returned result, success or refusal; it keeps the "0" set
                ' in Page_Load only when an exception was thrown.
                hfCodOperazione.Value = "1"
            Catch ex As Exception
                'caso: errore generico.
                ShowDialog(_PageMethods.GetLocString(20000006, aLingua, Session), _PageMethods.GetLocStringWidth(20000006, aLingua, Session), MsgType.Error, 130)
                ' The exception is logged twice: with full details to the file logger, and as its
                ' message only to the event logger.
                TPCommon.Log.WriteLog(TPCommon.Log.LevelType.Errors, TPCommon.Log.LoggerType.File, Nothing, ex, Nothing)
                TPCommon.Log.WriteLog(TPCommon.Log.LevelType.Errors, TPCommon.Log.LoggerType.Event, ex.Message, Nothing, Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds and applies the filter from the current filter fields.
    ''' </summary>
    Protected Sub rbFilterApplica_Click(sender As Object, e As EventArgs) Handles rbFilterApplica.Click
        ApplicaFiltro()
    End Sub

    ''' <summary>
    ''' Only the "ExportExcel" toolbar value is handled here.
    ''' </summary>
    Private Sub tbMain_ButtonClick(sender As Object, e As RadToolBarEventArgs) Handles tbMain.ButtonClick
        If e.Item.Value.Equals("ExportExcel") Then
            'esporto le tessere.
            Dim aLingua = _PageMethods.GetLinguaUtente(Session)
            ' Export columns match the grid columns without IDTessFid; the widths and formats
            ' arrays follow the same order.
            Dim aFields As String() = {"Codice", "Cognome", "Nome", "DataNascita", "FullDescrPV", "DataUltimaSpesa", "DescrStatoTessFid", "DescrCatTessFid", "DescrCircuitoTessFid", "CodTessFidMadre"}
            Dim aLabels As String() = {_PageMethods.GetLocString(10000004, aLingua, Session), _PageMethods.GetLocString(10000005, aLingua, Session), _PageMethods.GetLocString(10000006, aLingua, Session), _PageMethods.GetLocString(10000007, aLingua, Session), _PageMethods.GetLocString(10000008, aLingua, Session), _PageMethods.GetLocString(10000009, aLingua, Session), _PageMethods.GetLocString(10000010, aLingua, Session), _PageMethods.GetLocString(10000011, aLingua, Session), _PageMethods.GetLocString(10000012, aLingua, Session), _PageMethods.GetLocString(10000013, aLingua, Session)}
            Dim aWidths As Int16() = {15, 20, 20, 20, 30, 20, 20, 20, 20, 15}
            Dim aFormats As String() = {String.Empty, String.Empty, String.Empty, "dd/MM/yyyy", String.Empty, "dd/MM/yyyy HH:mm", String.Empty, String.Empty, String.Empty, String.Empty}

            'determino filtro solo su punti vendita dell'utente e filtro aggiuntivo.
            Dim oFilter As String = Nothing
            ' The export uses the saved filter and ItemList without page ids, so it returns every
            ' matching card across all grid pages, sorted by Codice.
            If ViewState("Filtro") IsNot Nothing Then oFilter = ViewState("Filtro").ToString()

            'carico le tessere fidelity.
            Dim strID As String = _PageMethods.GetStringID(Application)
            Using oTessereFid As New TPFidelity.TessereFid(My.Settings.DBParams, strID)
                Using oTessereDT As DataTable = oTessereFid.ItemList(Nothing, oFilter, "Codice", IDUtente)
                    ' With no rows, nothing is written and the page renders normally.
                    If oTessereDT.Rows.Count > 0 Then
                        Dim exportBytes As Byte() = New TPTelerikWebCode.Exports().ExportToExcel(oTessereDT, "Tessere", aFields, aLabels, aWidths, aFormats).ToArray()
                        ' Clears the headers and content already buffered so the response holds
                        ' only the xlsx bytes. Response.End then stops the request so no page
                        ' markup is appended.
                        Response.ClearHeaders()
                        Response.ClearContent()
                        Response.AppendHeader("content-disposition", "attachment; filename=ExportedFile.xlsx")
                        Response.ContentType = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
                        Response.BinaryWrite(exportBytes)
                        Response.End()
                    End If
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sets every visible text from localised strings, looked up by numeric id in the user's
    ''' language. It runs only on the first request, and ViewState keeps the texts on postbacks.
    ''' </summary>
    Private Sub InitUI()
        Dim aLingua = _PageMethods.GetLinguaUtente(Session)

        'pagina generale
        lblPageTitle.Text = _PageMethods.GetLocString(10000030, aLingua, Session)

        'tool bar generale
        tbMain.Items.FindItemByValue("Filter").Text = _PageMethods.GetLocString(10000014, aLingua, Session)
        tbMain.Items.FindItemByValue("Edit").Text = _PageMethods.GetLocString(10000015, aLingua, Session)
        tbMain.Items.FindItemByValue("Replace").Text = _PageMethods.GetLocString(10000016, aLingua, Session)
        tbMain.Items.FindItemByValue("ManualPoints").Text = _PageMethods.GetLocString(10000017, aLingua, Session)
        tbMain.Items.FindItemByValue("ExportExcel").Text = _PageMethods.GetLocString(10000018, aLingua, Session)
        tbMain.Items.FindItemByValue("Close").Text = _PageMethods.GetLocString(10000019, aLingua, Session)

        'maschera delle tessere fidelity. ----------------------------------------------------------------------------------------------
        'maschera di filtro.
        lblFilterCodiceTessera.Text = _PageMethods.GetLocString(10000031, aLingua, Session)
        lblFilterNome.Text = _PageMethods.GetLocString(10000006, aLingua, Session)
        lblFilterCognome.Text = _PageMethods.GetLocString(10000005, aLingua, Session)
        lblFilterCategoria.Text = _PageMethods.GetLocString(10000011, aLingua, Session)
        lblFilterCircuito.Text = _PageMethods.GetLocString(10000012, aLingua, Session)
        lblFilterPuntoVendita.Text = _PageMethods.GetLocString(10000008, aLingua, Session)

        Me.rbFilterApplica.Text = _PageMethods.GetLocString(10000032, aLingua, Session)
        Me.rbFilterPulisci.Text = _PageMethods.GetLocString(10000033, aLingua, Session)

        'maschera di sostituzione tessera.
        lblOldCardCode.Text = _PageMethods.GetLocString(10000038, aLingua, Session)
        lblNewCardCode.Text = _PageMethods.GetLocString(10000039, aLingua, Session)
        rbReplaceConfirm.Text = _PageMethods.GetLocString(10000003, aLingua, Session)

        'maschera di assegnazione punti manuali.
        lblManualPointsCardCode.Text = _PageMethods.GetLocString(10000031, aLingua, Session)
        lblManualPointsPunti.Text = _PageMethods.GetLocString(10000042, aLingua, Session)
        lblManualPointsPuntoVendita.Text = _PageMethods.GetLocString(10000008, aLingua, Session)
        lblManualPointsRaccolta.Text = _PageMethods.GetLocString(10000020, aLingua, Session)
        lblManualPointsAccumulatore.Text = _PageMethods.GetLocString(10000021, aLingua, Session)

        rbManualPointConfirm.Text = _PageMethods.GetLocString(10000003, aLingua, Session)

        'tessere fidelity
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelTessFidEdit", _PageMethods.GetLocString(20000003, aLingua, Session))
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelTessFidEditWidth", _PageMethods.GetLocStringWidth(20000003, aLingua, Session).ToString())

        rwFilter.Title = _PageMethods.GetLocString(10000014, aLingua, Session)
        rwCard.Title = _PageMethods.GetLocString(10000067, aLingua, Session)
        rwReplaceCard.Title = _PageMethods.GetLocString(10000068, aLingua, Session)
        rwManualPoints.Title = _PageMethods.GetLocString(10000017, aLingua, Session)
    End Sub

#End Region

#Region "Page Events"

    ''' <summary>
    ''' Runs before Load and before any control event handler. An expired session is redirected to
    ''' the login page, which returns here afterwards.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        'controllo accesso alla pagina.
        If _PageMethods.CheckSessionTimeout(Session) Then
            Response.Redirect("~\Login.aspx?ReturnUrl=~%2fProtected%2fLoyaltyTessere.aspx")
            Exit Sub
        End If

        ' Reloaded from the session on every request, so the ViewState copies always match the
        ' current session.
        IDUtente = _PageMethods.GetIDUtente(Session)
        ' Formatting with "D" gives the decimal digits of the language value, which Short.Parse
        ' then stores as a Short.
        LinguaUtente = Short.Parse(_PageMethods.GetLinguaUtente(Session).ToString("D"))
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Reset before any button Click handler runs, because those handlers fire after Load. The
        ' field is "0" unless a handler in this same postback changes it.
        hfCodOperazione.Value = "0"

        ' Dropdowns and labels are filled only on the first request. On postbacks they come back
        ' from ViewState, which keeps the user's selections.
        If Not IsPostBack Then
            InitUI()

            'riempio le drop down del filtro.
            FillDDLFilterCategorieTessFid()
            FillDDLFilterCircuitiTessFid()
            FillDDLFilterPuntiVendita()

            'riempio le drop down ddl dialogo assegnazione punti manuali.
            FillDDLRaccolte()
            ' Must come after FillDDLFilterPuntiVendita. At this point the filter dropdowns have
            ' no selection, so the first grid load is limited only by the visible points of sale.
            ApplicaFiltro()
        End If
    End Sub

    ''' <summary>
    ''' Runs at the end of every request, after all detail tables have been bound.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        'rilascio l'oggetto dei saldi condiviso dai dettagli espansi nella richiesta.
        If _AccumulatoreSaldi IsNot Nothing Then _AccumulatoreSaldi.Dispose()
    End Sub

#End Region

End Class
