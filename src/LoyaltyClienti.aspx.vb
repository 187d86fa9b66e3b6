' Lists loyalty customers in a paged Telerik grid, with a detail table of each customer's cards,
' and lets the user filter the list, delete selected customers and export the filtered set to
' Excel. Page_Init copies the user ID and language into ViewState on every request. The first
' Page_Load fills the three filter drop-downs and then calls ApplicaFiltro, which builds a SQL
' WHERE fragment and keeps it in ViewState "Filtro". NeedDataSource combines that fragment with
' ViewState "GridPageNum" to load only the current page, and the Excel export reuses the same
' fragment. The cards object in _TessereFid is created on the first detail bind and disposed on
' unload.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports TPBase
Imports TPSqlServer
Imports TPAnag
Imports TPFidelity
Imports Telerik.Web.UI
Imports TPTelerikWebCode

Public Class LoyaltyClienti
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper for session data, localised strings and the passphrase string from
    ''' Application; every handler in the request goes through this one instance.
    ''' </summary>
    Private ReadOnly _PageMethods As New PageMethods
    ''' <summary>
    ''' Created on the first detail-table bind and then reused for every other customer expanded in
    ''' the same request, so each expansion does not open its own object; Page_Unload disposes it.
    ''' </summary>
    Private _TessereFid As TessereFid

#Region "Properties"
    ''' <summary>
    ''' Kept in ViewState under "IDUtene" so it survives postbacks; Page_Init writes it again on
    ''' every request, and until then CInt of an empty entry gives 0.
    ''' </summary>
    Public Property IDUtente() As Integer
        Set(ByVal value As Integer)
            Me.ViewState("IDUtene") = value
        End Set
        Get
            Return CInt(Me.ViewState("IDUtene"))
        End Get
    End Property

    ''' <summary>
    ''' Holds the user's language as its numeric enum value, written in Page_Init from the session.
    ''' </summary>
    Public Property LinguaUtente() As Short
        Set(ByVal value As Short)
            Me.ViewState("LinguaUtene") = value
        End Set
        Get
            Return CShort(Me.ViewState("LinguaUtene"))
        End Get
    End Property
#End Region

#Region "Filter"
    ''' <summary>
    ''' Binds every card category, sorted by description, with no condition passed; Codice is
    ''' fetched but only the ID and description are bound to the list.
    ''' </summary>
    Private Sub FillDDLFilterCategorieTessFid()

        Using cats As New CategorieTessFid(My.Settings.DBParams)
            Dim cols As String() = {"IDCategoriaTessFid", "Codice", "Descrizione"}
            ddlFilterCategoriaFid.DataValueField = "IDCategoriaTessFid"
            ddlFilterCategoriaFid.DataTextField = "Descrizione"
            ddlFilterCategoriaFid.DataSource = cats.ItemList(cols, Nothing, "Descrizione")
            ddlFilterCategoriaFid.DataBind()
        End Using

    End Sub
    ''' <summary>
    ''' Same pattern as the category list, for circuits: all rows, sorted by description, with the
    ''' ID as value.
    ''' </summary>
    Private Sub FillDDLFilterCircuitiTessFid()

        Using circuiti As New CircuitiTessFid(My.Settings.DBParams)
            Dim cols As String() = {"IDCircuitoTessFid", "Codice", "Descrizione"}
            ddlFilterCircuitoFid.DataValueField = "IDCircuitoTessFid"
            ddlFilterCircuitoFid.DataTextField = "Descrizione"
            ddlFilterCircuitoFid.DataSource = circuiti.ItemList(cols, Nothing, "Descrizione")
            ddlFilterCircuitoFid.DataBind()
        End Using

    End Sub
    ''' <summary>
    ''' Restricts the store list to the stores the user may see; a Nothing or empty ID list leaves
    ''' where as Nothing, so no restriction is passed.
    ''' </summary>
    Private Sub FillDDLFilterPuntiVendita()

        Using pvs As New PuntiVendita(My.Settings.DBParams)
            Dim cols As String() = {"IDPV", "Descrizione"}
            Dim where As String = Nothing
            ' FILTRO PER VISIONE DATI
            Dim arrID As String() = _PageMethods.GetIDPVVisioneDati(Session)
            If arrID IsNot Nothing AndAlso arrID.Length > 0 Then
                ' For example, arrID {"3","7"} gives "IDPV IN (3,7)".
                where = "IDPV" + " IN (" + String.Join(",", arrID) + ")"
            End If
            ddlFilterPuntiVendita.DataValueField = "IDPV"
            ddlFilterPuntiVendita.DataTextField = "Descrizione"
            ddlFilterPuntiVendita.DataSource = pvs.ItemList(cols, where, "Descrizione")
            ddlFilterPuntiVendita.DataBind()
        End Using

    End Sub
    ''' <summary>
    ''' Builds one WHERE string from the filter controls, seeded with the same store restriction as
    ''' the drop-down. Each active filter adds " AND " only when the string is already non-blank, so
    ''' the first clause never starts with AND. Blank text boxes and empty selections add nothing.
    ''' </summary>
    Private Sub ApplicaFiltro()

        Dim where As String = Nothing

        ' FILTRO PER VISIONE DATI
        Dim arrID As String() = _PageMethods.GetIDPVVisioneDati(Session)
        If arrID IsNot Nothing AndAlso arrID.Length > 0 Then
            where = "IDPV" + " IN (" + String.Join(",", arrID) + ")"
        End If

        ' - FILTERS

        Dim colClienteID = "IDClienteFid" ' Tabella TESSERA FIDELITY
        ' The customer ID column of TesseraFidelity is decrypted with the passphrase and cast to
        ' text, so the card subqueries below can return customer IDs for the IN tests against
        ' viewClienteFidelity.IDClienteFid.
        Dim innercols = String.Format("CAST(DECRYPTBYPASSPHRASE('{0}', {1}) AS VARCHAR(MAX))", _PageMethods.GetStringID(Application), colClienteID)

        ' SELECT STRING
        Dim selstr As String = ""

        ' Filter CardCode
        If Not String.IsNullOrWhiteSpace(txtFilterCardCode.Text) Then
            ' An asterisk works as a wildcard, so "12*" becomes LIKE '12%'; without one the code
            ' must match exactly. Single quotes are doubled so they stay literal inside the SQL
            ' string.
            If txtFilterCardCode.Text.Contains("*") Then
                selstr = String.Format("SELECT {0} FROM {1} WHERE {2} LIKE '{3}'", innercols, "TesseraFidelity", "Codice", txtFilterCardCode.Text.Replace("*", "%").Replace("'", "''"))
            Else
                selstr = String.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'", innercols, "TesseraFidelity", "Codice", txtFilterCardCode.Text.Replace("'", "''"))
            End If
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            where += String.Format(" {0}.{1} IN (", "viewClienteFidelity", colClienteID) + selstr + ")"
        End If

        ' Filter Nome
        If Not String.IsNullOrWhiteSpace(txtFilterNome.Text) Then
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            ' With an asterisk the user sets the pattern ("Ma*" becomes LIKE 'Ma%', names that
            ' start with Ma). Without one the text may appear anywhere ("ar" becomes LIKE '%ar%').
            If txtFilterNome.Text.Contains("*") Then
                where += "Nome" + " LIKE '" + txtFilterNome.Text.Replace("*", "%").Replace("'", "''") + "'"
            Else
                where += "Nome" + " LIKE '%" + txtFilterNome.Text.Replace("'", "''") + "%'"
            End If
        End If

        ' Filter Cognome
        If Not String.IsNullOrWhiteSpace(txtFilterCognome.Text) Then
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            If txtFilterCognome.Text.Contains("*") Then
                where += "Cognome" + " LIKE '" + txtFilterCognome.Text.Replace("*", "%").Replace("'", "''") + "'"
            Else
                where += "Cognome" + " LIKE '%" + txtFilterCognome.Text.Replace("'", "''") + "%'"
            End If
        End If

        ' Filter Category
        If Not String.IsNullOrEmpty(ddlFilterCategoriaFid.SelectedValue) Then
            ' The selected value is parsed to Integer before it is formatted, so only a number
            ' reaches the SQL, and a non-numeric value throws. The subquery returns the owners of
            ' cards in that category.
            selstr = String.Format("SELECT {0} FROM {1} WHERE {2} = {3}", innercols, "TesseraFidelity", "IDCategoriaTessFid", Integer.Parse(ddlFilterCategoriaFid.SelectedValue))
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            where += String.Format(" {0}.{1} IN (", "viewClienteFidelity", colClienteID) + selstr + ")"
        End If

        ' Filter Circuit
        If Not String.IsNullOrEmpty(ddlFilterCircuitoFid.SelectedValue) Then
            ' Same subquery shape as the category filter, on the card's circuit.
            selstr = String.Format("SELECT {0} FROM {1} WHERE {2} = {3}", innercols, "TesseraFidelity", "IDCircuitoTessFid", Integer.Parse(ddlFilterCircuitoFid.SelectedValue))
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            where += String.Format(" {0}.{1} IN (", "viewClienteFidelity", colClienteID) + selstr + ")"
        End If

        ' FILTER PUNTO VENDITA
        If Not String.IsNullOrEmpty(ddlFilterPuntiVendita.SelectedValue) Then
            ' Matches customers who hold at least one card whose IDPV is the chosen store. The
            ' store itself is not tested against the customer row.
            selstr = String.Format("SELECT {0} FROM {1} WHERE {2} = {3}", innercols, "TesseraFidelity", "IDPV", Integer.Parse(ddlFilterPuntiVendita.SelectedValue))
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            where += String.Format(" {0}.{1} IN (", "viewClienteFidelity", colClienteID) + selstr + ")"
        End If

        ' Filter Tel.
        If Not String.IsNullOrWhiteSpace(txtFilterNumTel.Text) Then
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            ' One term is tested against three phone columns. The outer parentheses keep the ORs
            ' from binding with the ANDs around them; for example, "*555" gives ((Telefono1 LIKE
            ' '%555') OR (Telefono2 LIKE '%555') OR (TelMobile Like '%555')).
            If txtFilterNumTel.Text.Contains("*") Then
                where += String.Format("(({0} LIKE '{1}') OR ", "Telefono1", txtFilterNumTel.Text.Replace("*", "%").Replace("'", "''"))
                where += String.Format("({0} LIKE '{1}') OR ", "Telefono2", txtFilterNumTel.Text.Replace("*", "%").Replace("'", "''"))
                where += String.Format("({0} Like '{1}'))", "TelMobile", txtFilterNumTel.Text.Replace("*", "%").Replace("'", "''"))
            Else
                where += String.Format("(({0} LIKE '%{1}%') OR ", "Telefono1", txtFilterNumTel.Text.Replace("'", "''"))
                where += String.Format("({0} LIKE '%{1}%') OR ", "Telefono2", txtFilterNumTel.Text.Replace("'", "''"))
                where += String.Format("({0} LIKE '%{1}%'))", "TelMobile", txtFilterNumTel.Text.Replace("'", "''"))
            End If
        End If

        ' Filter E-Mail
        If Not String.IsNullOrWhiteSpace(txtFilterEMail.Text) Then
            If Not String.IsNullOrWhiteSpace(where) Then where += " AND "
            If txtFilterEMail.Text.Contains("*") Then
                where += String.Format("{0} LIKE '{1}'", "IndirizzoEMail", txtFilterEMail.Text.Replace("*", "%").Replace("'", "''"))
            Else
                where += String.Format("{0} LIKE '%{1}%'", "IndirizzoEMail", txtFilterEMail.Text.Replace("'", "''"))
            End If
        End If

        ' A new filter always restarts from page 1, so a shorter result never opens on a page past
        ' its end; the grid's pager is set back to the first page with it.
        Me.ViewState("GridPageNum") = 1
        ' CurrentPageIndex counts from 0, while GridPageNum counts from 1 as GetPageIDs expects.
        Me.rgClienti.CurrentPageIndex = 0
        ' Later postbacks read the filter from here, in NeedDataSource and in the export, not from
        ' the filter controls, so it only changes when ApplicaFiltro runs again.
        Me.ViewState("Filtro") = where
        Me.rgClienti.Rebind()
    End Sub
#End Region

#Region "Grid"
    ''' <summary>
    ''' Pages in two steps. GetPageIDs returns the customer IDs of the requested page under the
    ''' filter, then ItemList loads just those rows sorted by Codice. VirtualItemCount is taken from
    ''' Count over the whole filter, so the pager shows every page while only one page is bound. For
    ''' example, with PageSize 20 and GridPageNum 3, it asks for page 3 of 20-row pages.
    ''' </summary>
    Private Sub rgClienti_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles rgClienti.NeedDataSource

        Dim where As String = Nothing
        If Me.ViewState("Filtro") IsNot Nothing Then
            where = Me.ViewState("Filtro").ToString()
        End If
        Dim innerwhere As String = String.Empty

        Dim pageNum As Integer = 1
        If Me.ViewState("GridPageNum") IsNot Nothing Then
            pageNum = CInt(Me.ViewState("GridPageNum"))
        End If

        Using clienti As New ClientiFid(My.Settings.DBParams)
            Dim ids As Collection(Of Integer)
            ids = clienti.GetPageIDs(pageNum, rgClienti.PageSize, where, Nothing)
            If ids IsNot Nothing AndAlso ids.Count > 0 Then
                innerwhere = String.Format("{0} IN ({1})", "IDClienteFid", String.Join(Of Integer)(",", ids))
            End If
            ' When the page has no IDs, the condition becomes ID = -1 instead of blank, so
            ' ItemList is never called without a condition for an empty page.
            If String.IsNullOrWhiteSpace(innerwhere) Then
                innerwhere = "IDClienteFid = -1"
            End If
            rgClienti.VirtualItemCount = clienti.Count(where)
            rgClienti.DataSource = clienti.ItemList(Nothing, innerwhere, "Codice")
        End Using

    End Sub
    ''' <summary>
    ''' The pager's index counts from 0 and is stored +1. NeedDataSource reads this value on the
    ''' rebind that follows the page change.
    ''' </summary>
    Private Sub rgClienti_PageIndexChanged(sender As Object, e As GridPageChangedEventArgs) Handles rgClienti.PageIndexChanged
        ViewState("GridPageNum") = e.NewPageIndex + 1
    End Sub
    ''' <summary>
    ''' Runs for each expanded customer. Only the detail table named "TesseraFidelity" gets data
    ''' here, filtered by the parent row's IDClienteFid key and loaded for the current IDUtente.
    ''' </summary>
    Private Sub rgClienti_DetailTableDataBind(sender As Object, e As GridDetailTableDataBindEventArgs) Handles rgClienti.DetailTableDataBind

        Dim dataItem As GridDataItem = e.DetailTableView.ParentItem

        ' In questo metodo è "DataSource" e non "DataSourceVirtuale" perchè qui il Fill è sempre totale.

        Select Case e.DetailTableView.Name

            Case "TesseraFidelity"
                If _TessereFid Is Nothing Then
                    _TessereFid = New TessereFid(My.Settings.DBParams, _PageMethods.GetStringID(Application))
                End If
                ' grid tabelle detail --> inserita colonna ID Cliente per gestire Aggiorna and Annulla Edit
                Dim innerwhere As String = String.Format("{0} = {1}", "IDClienteFidEncoded", dataItem.GetDataKeyValue("IDClienteFid").ToString)
                ' Nessun ordinamento come da design
                e.DetailTableView.DataSource = _TessereFid.ItemList(Nothing, innerwhere, Nothing, IDUtente)

        End Select

    End Sub
#End Region

#Region "Init GUI"
    ''' <summary>
    ''' Lays out the master table and its first detail table with localised headers in the user's
    ''' language. The detail column names must match the fields that TessereFid.ItemList returns.
    ''' </summary>
    Private Sub rgClienti_Init(sender As Object, e As EventArgs) Handles rgClienti.Init

        RadGridLayout.Customize(rgClienti)
        Dim langID As Enumerati.CodLingua = _PageMethods.GetLinguaUtente(Session)

        ' cols, colsLen, colsHead, format and editable are parallel arrays, 7 entries here and 8 for
        ' the detail table. They must keep the same length and order.
        Dim cols As String() = {"IDClienteFid", "DescrTitolo", "Cognome", "Nome", "DataNascita", "CAP", "Citta"}
        ' The ID column gets width 0 and a blank header, but it stays in the layout because the
        ' deletion handler reads the customer ID from its cell text.
        Dim colsLen As Int16() = {0, 60, 200, 200, 125, 150, 200}
        Dim colsHead As String() = {String.Empty,
                                    _PageMethods.GetLocString(10000045, langID, Session),
                                   _PageMethods.GetLocString(10000005, langID, Session),
                                   _PageMethods.GetLocString(10000006, langID, Session),
                                   _PageMethods.GetLocString(10000007, langID, Session),
                                   _PageMethods.GetLocString(10000043, langID, Session),
                                   _PageMethods.GetLocString(10000044, langID, Session)}
        ' The birth date is shown as dd/MM/yyyy. ItemDataBound parses the cell with the same
        ' pattern, so the two formats must stay in step.
        Dim format As String() = {String.Empty, String.Empty, String.Empty, String.Empty, "{0:dd/MM/yyyy}", String.Empty, String.Empty}
        Dim editable As Boolean() = {False, False, False, False, False, False, False}
        RadGridLayout.ApplyStile(rgClienti.MasterTableView, cols, colsLen, colsHead, format, editable, False, -1, True, True, True, 20, True, Nothing, Nothing, False, False)

        ' grid tabelle detail --> inserita colonna ID Cliente per gestire Aggiorna and Annulla Edit
        cols = {"IDTessFid", "IDClienteFidEncoded", "Codice", "DescrStatoTessFid", "DescrCatTessFid", "DescrCircuitoTessFid", "FullDescrPV", "CodTessFidMadre"}
        ' The two leading ID columns of the detail table get width 0 and blank headers, like the
        ' master ID column.
        colsLen = {0, 0, 150, 150, 200, 200, 200, 150}
        colsHead = {String.Empty,
                    String.Empty,
                   _PageMethods.GetLocString(10000031, langID, Session),
                   _PageMethods.GetLocString(10000010, langID, Session),
                   _PageMethods.GetLocString(10000011, langID, Session),
                   _PageMethods.GetLocString(10000012, langID, Session),
                   _PageMethods.GetLocString(10000008, langID, Session),
                   _PageMethods.GetLocString(10000013, langID, Session)}
        format = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}
        editable = {False, False, False, False, False, False, False, False}
        RadGridLayout.ApplyStile(rgClienti.MasterTableView.DetailTables(0), cols, colsLen, colsHead, format, editable, False, -1, True, False, False, 20, True, Nothing, "Nessun Tessera Assegnata.", False, False)

    End Sub
    ''' <summary>
    ''' Only touches rows of the table with an empty Name, which is the master list; detail rows
    ''' belong to the table named "TesseraFidelity". A birth date of 01/01/1900 is parsed, found
    ''' equal to New Date(1900, 1, 1), and the cell is blanked.
    ''' </summary>
    Private Sub rgClienti_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rgClienti.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim dataItem = TryCast(e.Item, GridDataItem)
            If dataItem IsNot Nothing Then
                If dataItem.OwnerTableView.Name = String.Empty Then
                    Dim d As Date
                    d = Date.ParseExact(dataItem("DataNascita").Text, "dd/MM/yyyy", CultureInfo.InvariantCulture)
                    If d = New Date(1900, 1, 1) Then
                        dataItem("DataNascita").Text = String.Empty
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "Button Click"
    ''' <summary>
    ''' Re-runs the whole filter build, which also resets the grid to page 1.
    ''' </summary>
    Protected Sub rbFilterApplica_Click(sender As Object, e As EventArgs) Handles rbFilterApplica.Click
        ApplicaFiltro()
    End Sub
#End Region

#Region "Dialog"

#Region "Question"
    ''' <summary>
    ''' Runs after the user confirms deletion. For each selected row it collects the customer's
    ''' cards, dissociates them, and only then deletes the customer, so cards are detached before
    ''' their owner is removed.
    ''' </summary>
    Private Sub rbDlgQuestionYes_Click(sender As Object, e As EventArgs) Handles rbDlgQuestionYes.Click

        Dim idc As Integer
        Using cli As New ClientiFid(My.Settings.DBParams)
            Using tessFid As New TessereFid(My.Settings.DBParams, _PageMethods.GetStringID(Application))
                For Each selItem As GridDataItem In rgClienti.SelectedItems
                    ' The ID comes from the cell text of the ID column, so that column must stay
                    ' in the master layout for deletion to work.
                    idc = Integer.Parse(selItem("IDClienteFid").Text)

                    ' Dissociazione Tessere
                    Dim tessID As Collection(Of Integer) = tessFid.GetItemIDs($"{"IDClienteFidEncoded"} = {idc}", Nothing)
                    ' A customer with no cards skips Dissocia and goes straight to deletion.
                    If tessID.Count <> 0 Then
                        tessFid.Dissocia(tessID.ToArray)
                    End If

                    ' Cancella cliente
                    cli.DelItem(cli.GetItem(idc))
                    rgClienti.Rebind()
                Next
            End Using
        End Using

    End Sub
#End Region

#End Region

#Region "ToolBar"
    ''' <summary>
    ''' ExportExcel is the only toolbar value handled on the server; any other value falls through
    ''' the Select Case and does nothing here.
    ''' </summary>
    Private Sub tbMain_ButtonClick(sender As Object, e As RadToolBarEventArgs) Handles tbMain.ButtonClick

        Select Case e.Item.Value
            Case "ExportExcel"

                Dim langID As Enumerati.CodLingua = _PageMethods.GetLinguaUtente(Session)
                Dim tab As DataTable
                Dim colsdb As String()
                Dim colsvis As String()
                Dim colswid As Int16()
                Dim coldata As String()
                With New LogicaGestFid(My.Settings.DBParams, _PageMethods.GetStringID(Application))
                    ' Uses the same Filtro as the grid, or an empty string when none is set. No
                    ' page number is passed, so the export is not limited to the rows on the
                    ' current grid page.
                    tab = .GetInfoClientiFidExportExcel(IDUtente, If(Me.ViewState("Filtro") Is Nothing, String.Empty, Me.ViewState("Filtro").ToString))
                End With
                ' colsdb, colsvis, colswid and coldata are parallel, with 17 entries each in the
                ' same order. coldata sets dd/MM/yyyy only for the three date columns.
                colsdb = {"Nome", "Cognome", "DescrSesso", "DataNascita", "IndirizzoEMail", "Telefono1", "Telefono2", "TelMobile", "Indirizzo", "CAP", "Citta", "Codice", "DescrStatoTessFid", "DescrCatTessFid", "DescrCircuitoTessFid", "DataEmissione", "DataScadenza"}
                colsvis = {"Nome", "Cognome", "Sesso", "Data Nascita", "E-Mail", "Tel. 1", "Tel. 2", "Tel. Mobile", "Indirizzo", "C.A.P.", "Città", "Codice", "Stato", "Categoria", "Circuito", "Data" + ControlChars.NewLine + "Emissione", "Data" + ControlChars.NewLine + "Scadenza"}
                colswid = {20, 20, 20, 20, 30, 20, 20, 20, 30, 10, 30, 20, 30, 20, 20, 10, 20}
                coldata = {String.Empty, String.Empty, String.Empty, "dd/MM/yyyy", String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "dd/MM/yyyy", "dd/MM/yyyy"}

                ' Export Data Table to Excel
                ' With no rows nothing is written, and the page posts back normally without a
                ' file.
                If tab.Rows.Count > 0 Then
                    Dim byteData() As Byte = (New TPTelerikWebCode.Exports).ExportToExcel(tab,
                                                                                          "Clienti Fidelity",
                                                                                          colsdb,
                                                                                          colsvis,
                                                                                          colswid,
                                                                                          coldata).ToArray
                    ' Clears headers and buffered content so the page's own markup does not mix
                    ' with the workbook bytes. Response.End then stops the request, so nothing
                    ' else is written after the file.
                    Response.ClearHeaders()
                    Response.ClearContent()
                    Response.AppendHeader("content-disposition", "attachment; filename=ExportedFile.xlsx")
                    Response.ContentType = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
                    Response.BinaryWrite(byteData)
                    Response.End()
                End If

        End Select

    End Sub
#End Region

#Region "Init"
    ''' <summary>
    ''' Sets the localised title, toolbar, filter-window and dialog texts. It expects toolbar items
    ''' with exactly these values; FindItemByValue returns Nothing for a missing one and setting
    ''' Text then fails.
    ''' </summary>
    Private Sub InitUI()

        Dim lang As Enumerati.CodLingua = _PageMethods.GetLinguaUtente(Session)

        lblPageTitle.Text = _PageMethods.GetLocString(10000046, lang, Session)

        tbMain.Items.FindItemByValue("Filter").Text = _PageMethods.GetLocString(10000014, lang, Session)
        tbMain.Items.FindItemByValue("New").Text = _PageMethods.GetLocString(10000047, lang, Session)
        tbMain.Items.FindItemByValue("Del").Text = _PageMethods.GetLocString(10000048, lang, Session)
        tbMain.Items.FindItemByValue("Edit").Text = _PageMethods.GetLocString(10000015, lang, Session)
        tbMain.Items.FindItemByValue("ExportExcel").Text = _PageMethods.GetLocString(10000018, lang, Session)
        tbMain.Items.FindItemByValue("Close").Text = _PageMethods.GetLocString(10000019, lang, Session)

        rwFilter.Title = _PageMethods.GetLocString(10000014, lang, Session)
        lblFilterCardCode.Text = _PageMethods.GetLocString(10000031, lang, Session)
        lblFilterNome.Text = _PageMethods.GetLocString(10000006, lang, Session)
        lblFilterCognome.Text = _PageMethods.GetLocString(10000005, lang, Session)
        lblFilterPuntoVendita.Text = _PageMethods.GetLocString(10000008, lang, Session)
        lblFilterCategoria.Text = _PageMethods.GetLocString(10000011, lang, Session)
        lblFilterCircuito.Text = _PageMethods.GetLocString(10000012, lang, Session)
        lblFilterNumTel.Text = _PageMethods.GetLocString(10000053, lang, Session)
        lblFilterEMail.Text = _PageMethods.GetLocString(10000055, lang, Session)
        rbFilterApplica.Text = _PageMethods.GetLocString(10000032, lang, Session)
        rbFilterPulisci.Text = _PageMethods.GetLocString(10000033, lang, Session)

        rwCustomer.Title = _PageMethods.GetLocString(10000066, lang, Session)

    End Sub
    ''' <summary>
    ''' Passes localised messages and their widths to client script through hidden fields. Fields
    ''' registered this way are not kept across postbacks, so Page_Load calls this before its
    ''' postback check.
    ''' </summary>
    Private Sub InitUIMsg()

        Dim lang As Enumerati.CodLingua = _PageMethods.GetLinguaUtente(Session)

        Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelClienteFidEdit", _PageMethods.GetLocString(20000025, lang, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelClienteFidEditWidth", _PageMethods.GetLocStringWidth(20000025, lang, Session).ToString())
        Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelClienteFidDel", _PageMethods.GetLocString(20000032, lang, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelClienteFidDelWidth", _PageMethods.GetLocStringWidth(20000032, lang, Session).ToString())
        Page.ClientScript.RegisterHiddenField("hfMsg_ConfirmClienteDel", _PageMethods.GetLocString(20000033, lang, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_ConfirmClienteDelWidth", _PageMethods.GetLocStringWidth(20000033, lang, Session).ToString())

    End Sub
#End Region

#Region "Pages Events"
    ''' <summary>
    ''' An expired session redirects to the login page with this page as the return URL. The Return
    ''' keeps the user data from being read when the redirect does not end the request.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init

        If _PageMethods.CheckSessionTimeout(Session) Then
            Response.Redirect("~\Login.aspx?ReturnUrl=~%2fProtected%2fLoyaltyClienti.aspx")
            Return
        End If

        ' Get User Info
        Me.IDUtente = _PageMethods.GetIDUtente(Session)
        ' The language enum is formatted with "D" as its numeric value and parsed to Short; for
        ' example, an enum value of 2 becomes "2" and then 2S.
        Me.LinguaUtente = Short.Parse(_PageMethods.GetLinguaUtente(Session).ToString("D"))

    End Sub

    ''' <summary>
    ''' The drop-downs must be filled before ApplicaFiltro because it reads their SelectedValue. On
    ''' postbacks the controls and the ViewState filter carry over, so only the hidden fields are
    ''' registered again.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        InitUIMsg()

        If IsPostBack Then
            Return
        End If

        InitUI()

        ' Set filter per visione dati
        FillDDLFilterPuntiVendita()
        FillDDLFilterCategorieTessFid()
        FillDDLFilterCircuitiTessFid()
        ApplicaFiltro()

    End Sub

    Private Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        ' Releases the cards' data object that the detail binds of this request shared.
        If _TessereFid IsNot Nothing Then _TessereFid.Dispose()
    End Sub
#End Region

End Class
