Imports System.Globalization
Imports Telerik.Web.UI

Partial Public Class LoyaltyCliente
    Inherits System.Web.UI.Page

#Region "Declarations"
    ''' <summary>
    ''' One helper instance is shared by every handler on the page. It supplies localized strings
    ''' and their display widths, common lookup data, configuration, the session language and the
    ''' identifier passed to the card store.
    ''' </summary>
    Private _PageMethods As New PageMethods
    ''' <summary>
    ''' Chooses which icon ShowDialog places beside the message text.
    ''' </summary>
    Private Enum MsgType
        Info
        [Error]
        Warning
    End Enum
#End Region

#Region "Properties"
    ''' <summary>
    ''' Holds the client being edited in the hidden field hfIDClienteFid, so the value survives
    ''' postbacks; -1 stands for a new client not yet saved. The getter uses Integer.Parse, so the
    ''' field must already hold an integer text, which Page_Load writes on the first request from
    ''' the ID query parameter.
    ''' </summary>
    Public Property IDClienteFid() As Integer
        Get
            Return Integer.Parse(Me.hfIDClienteFid.Value)
        End Get
        Set(ByVal value As Integer)
            Me.hfIDClienteFid.Value = value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Holds the user id from the IDUtente query string in view state under the key "IDUtene", or
    ''' -1 when the parameter is absent; it is passed to the card query in rgCards_NeedDataSource.
    ''' If it is read before being set, CInt of Nothing gives 0.
    ''' </summary>
    Public Property IDUtente() As Integer
        Get
            Return CInt(ViewState("IDUtene"))
        End Get
        Set(ByVal value As Integer)
            ViewState("IDUtene") = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the language from the Language query string, or -1 when absent. It is stored as the
    ''' enum and read back through CShort, so its values must fit a Short. Dialog texts and lookup
    ''' lists use it, while InitUI and the grid headers take the language from the session instead.
    ''' </summary>
    Public Property Lingua() As TPBase.Enumerati.CodLingua
        Get
            Return CType(CShort(ViewState("LinguaUtene")), TPBase.Enumerati.CodLingua)
        End Get
        Set(ByVal value As TPBase.Enumerati.CodLingua)
            ViewState("LinguaUtene") = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Opens the modal window rwDlgMsg with the given text and icon. The width is the caller's
    ''' measured text width plus a fixed 60, so a width of 240 gives a 300-wide window. The height
    ''' comes straight from the caller: 130 for most errors, 155 or 185 where a card code or a
    ''' client name is inserted. VisibleOnPageLoad makes the window show when the returned page
    ''' loads.
    ''' </summary>
    Private Sub ShowDialog(ByVal Message As String, ByVal MessageWidth As Short, ByVal MessageType As MsgType, ByVal DialogHeight As Integer)
        Me.lblDlgMsg.Text = Message
        ' A type outside the three cases leaves ImageUrl as it already was.
        Select Case MessageType
            Case MsgType.Info
                Me.imgDlgMsg.ImageUrl = "~/Images/Dialogs/Info48.png"
            Case MsgType.Warning
                Me.imgDlgMsg.ImageUrl = "~/Images/Dialogs/Warning48.png"
            Case MsgType.Error
                Me.imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
        End Select
        Me.rwDlgMsg.Width = 60 + MessageWidth
        Me.rwDlgMsg.Height = DialogHeight
        Me.rwDlgMsg.VisibleOnPageLoad = True
    End Sub
    ''' <summary>
    ''' Binds the five classification drop-downs from the shared lookup list, each filtered by its
    ''' own CodTipo, with Codice as value and Descrizione as text. It must run before any
    ''' SelectedValue is assigned, because Page_Load selects items by these codes and rbSave_Click
    ''' converts the selected codes back to the client enums.
    ''' </summary>
    Private Sub FillDropDownList()
        ' The lookup is fetched in the page language, so the descriptions follow the Language
        ' query parameter.
        Dim InfoComuni As TPBase.InfoComuni = Me._PageMethods.InfoComuni(Me.Lingua, Me.Session)

        ' TipoTitolo
        Me.ddlTitolo.DataValueField = "Codice"
        Me.ddlTitolo.DataTextField = "Descrizione"
        Me.ddlTitolo.DataSource = InfoComuni.OnMemoryItemList("CodTipo = 21", Nothing)
        Me.ddlTitolo.DataBind()

        ' Sesso
        Me.ddlSesso.DataValueField = "Codice"
        Me.ddlSesso.DataTextField = "Descrizione"
        Me.ddlSesso.DataSource = InfoComuni.OnMemoryItemList("CodTipo = 17", Nothing)
        Me.ddlSesso.DataBind()

        ' Stato Civile
        Me.ddlStatoCivile.DataValueField = "Codice"
        Me.ddlStatoCivile.DataTextField = "Descrizione"
        Me.ddlStatoCivile.DataSource = InfoComuni.OnMemoryItemList("CodTipo = 20", Nothing)
        Me.ddlStatoCivile.DataBind()

        ' Livello Istruzione
        Me.ddlIstruzione.DataValueField = "Codice"
        Me.ddlIstruzione.DataTextField = "Descrizione"
        Me.ddlIstruzione.DataSource = InfoComuni.OnMemoryItemList("CodTipo = 19", Nothing)
        Me.ddlIstruzione.DataBind()

        ' Professione
        Me.ddlProfessione.DataValueField = "Codice"
        Me.ddlProfessione.DataTextField = "Descrizione"
        Me.ddlProfessione.DataSource = InfoComuni.OnMemoryItemList("CodTipo = 18", Nothing)
        Me.ddlProfessione.DataBind()

        ' This only drops the local reference; nothing is disposed here.
        InfoComuni = Nothing
    End Sub
    ''' <summary>
    ''' Gestisce il databind/caricamento delle tessere fidelity
    ''' </summary>
    Private Sub rgCards_NeedDataSource(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rgCards.NeedDataSource
        Using Tessere As New TPFidelity.TessereFid(My.Settings.DBParams, Me._PageMethods.GetStringID(Me.Application))
            ' For a new client (IDClienteFid = -1) the filter tests IDTessFid = -1 instead of the
            ' client column; otherwise client 42 gives "IDClienteFidEncoded = 42". Rows are
            ' ordered by Codice and the query also receives IDUtente. The grid calls this whenever
            ' it needs data, including after every Rebind below.
            Dim lstFilters As String = If(Me.IDClienteFid.Equals(-1), String.Format("{0} = -1", "IDTessFid"), String.Format("{0} = {1}", "IDClienteFidEncoded", Me.IDClienteFid))
            Me.rgCards.DataSource = Tessere.ItemList(Nothing, lstFilters, "Codice", Me.IDUtente)
        End Using
    End Sub
    ''' <summary>
    ''' Builds the card grid columns at control init, before any binding. The five arrays run in
    ''' parallel: entry i of each one describes the same column, so all must keep seven entries in
    ''' the same order. IDTessFid gets width 0 and no label, but it must stay, because
    ''' rbDlgQuestionYes_Click and the log line read IDTessFid and Codice from the selected rows.
    ''' </summary>
    Private Sub rgCards_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rgCards.Init
        TPTelerikWebCode.RadGridLayout.Customize(Me.rgCards)
        Dim Lang As TPBase.Enumerati.CodLingua = Me._PageMethods.GetLinguaUtente(Me.Session)
        Dim DataFields() As String = {"IDTessFid",
                                      "Codice",
                                      "DescrStatoTessFid",
                                      "DescrCatTessFid",
                                      "DescrCircuitoTessFid",
                                      "FullDescrPV",
                                      "CodTessFidMadre"}
        Dim ColWidths() As Short = {0, 120, 150, 150, 150, 200, 120}
        ' Header texts use the session language, matching the order of DataFields; the hidden
        ' first column has an empty label.
        Dim Labels() As String = {String.Empty, Me._PageMethods.GetLocString(10000004, Lang, Me.Session), Me._PageMethods.GetLocString(10000010, Lang, Me.Session), Me._PageMethods.GetLocString(10000011, Lang, Me.Session), Me._PageMethods.GetLocString(10000012, Lang, Me.Session), Me._PageMethods.GetLocString(10000008, Lang, Me.Session), Me._PageMethods.GetLocString(10000013, Lang, Me.Session)}
        Dim DataTypes() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}
        ' An upper bound of 6 gives seven elements, all False, so no card column is editable.
        Dim IsEditableColumns(6) As Boolean
        TPTelerikWebCode.RadGridLayout.ApplyStile(Me.rgCards.MasterTableView, DataFields, ColWidths, Labels, DataTypes, IsEditableColumns, False, -1, True, False, False, 20, True, Me._PageMethods.GetLocString(10000082, Me.Session), Nothing, False, False)
    End Sub
    ''' <summary>
    ''' Gestisce il databind/caricamento dei consensi
    ''' </summary>
    Private Sub rgConsensi_NeedDataSource(ByVal sender As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rgConsensi.NeedDataSource
        Using Consensi As New TPFidelity.ClienteFidConsensi(My.Settings.DBParams)
            Dim lstFilters As String = String.Format("{0} = {1}", "IDClienteFid", Me.IDClienteFid)
            ' For a new client the filter becomes IDClienteFid = -1. The grid is disabled in that
            ' state and is rebound by rbSave_Click once the first save assigns a real id.
            Me.rgConsensi.DataSource = Consensi.ItemList(Nothing, lstFilters, Nothing)
        End Using
    End Sub
    ''' <summary>
    ''' Defines five consent columns. Both ids have width 0, yet rgConsensi_UpdateCommand expects
    ''' IDConsensoFid among the extracted values. Only FLConsenso (checkbox) and Data (date) are
    ''' marked editable, and no header labels are set.
    ''' </summary>
    Private Sub rgConsensi_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rgConsensi.Init
        TPTelerikWebCode.RadGridLayout.Customize(Me.rgConsensi)

        ' Visualizzazione: 
        ' - da db arriva una riga per ogni tipo consenso fid previsto, quindi l'utente può visualizzare i dati solo da qui (perché può capitare che non ci siano righe per il pdv locale o che il consenso non sia previsto. questo avviene perché la riga in tabella viene inserita solo dopo la personalizzazione!).

        ' Colonne non visibili e solo in lettura
        Dim DataFields() As String = {"IDClienteFid",
                                      "IDConsensoFid",
                                      "Descrizione",
                                      "FLConsenso",
                                      "Data"}
        Dim ColWidths() As Short = {0, 0, 220, 30, 90}
        Dim Labels() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}
        Dim DataTypes() As String = {String.Empty, String.Empty, String.Empty, "CheckBox", "Date"}
        Dim IsEditableColumns() As Boolean = {False, False, False, True, True}
        TPTelerikWebCode.RadGridLayout.ApplyStile(Me.rgConsensi.MasterTableView, DataFields, ColWidths, Labels, DataTypes, IsEditableColumns, False, -1, False, False, False, 20, False, Nothing, Nothing, True, False)
    End Sub
    ''' <summary>
    ''' Clears the shown date unless the cell text parses exactly as dd/MM/yyyy and differs from 1
    ''' January 1900, the value also treated as "no date" for the birth date in Page_Load. For
    ''' example "01/01/1900" and any non-date text both become empty, while "15/03/2020" stays. Rows
    ''' in edit mode are skipped so their editors keep their values.
    ''' </summary>
    Private Sub rgConsensi_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles rgConsensi.ItemDataBound
        If TypeOf e.Item Is GridDataItem AndAlso e.Item.IsInEditMode = False Then
            Dim item As GridDataItem = TryCast(e.Item, GridDataItem)

            ' Visualizza solo data valida e convertibile
            Dim dataValue As DateTime
            ' The second TryParseExact catches only the failed-parse case, so a successful parse
            ' to a date other than 1900-01-01 is the only path that keeps the text.
            If (DateTime.TryParseExact(item("Data").Text, "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dataValue) AndAlso dataValue = New DateTime(1900, 1, 1)) OrElse DateTime.TryParseExact(item("Data").Text, "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dataValue) = False Then
                item("Data").Text = String.Empty
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves one edited consent row. It extracts the edited values, loads this client's consent for
    ''' the extracted IDConsensoFid, sets the flag and date, and stores it with AddItem. When no
    ''' date comes back, today's date is used, so a consent saved without a date is stamped with the
    ''' save day.
    ''' </summary>
    Private Sub rgConsensi_UpdateCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles rgConsensi.UpdateCommand
        Dim editedItem As Telerik.Web.UI.GridEditableItem = CType(e.Item, Telerik.Web.UI.GridEditableItem)
        Dim newValues As New Hashtable
        editedItem.ExtractValues(newValues)
        Dim IDConsensoFid As Integer = CInt(newValues("IDConsensoFid"))

        Using Consensi As New TPFidelity.ClienteFidConsensi(My.Settings.DBParams)
            Dim Consenso As TPFidelity.ClienteFidConsensi.ClienteFidConsenso = Consensi.GetItem(Me.IDClienteFid, IDConsensoFid)
            Consenso.Consenso = CBool(newValues("FLConsenso"))
            If newValues("Data") Is Nothing Then
                Consenso.Data = Now.Date
            Else
                Consenso.Data = CDate(newValues("Data"))
            End If

            Consensi.AddItem(Consenso)
        End Using
    End Sub
    ''' <summary>
    ''' Rimuove il collegamento tra le tessere fidelity selezionate e il cliente
    ''' </summary>
    Private Sub rbDlgQuestionYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbDlgQuestionYes.Click
        ' Runs when the user confirms the removal dialog; the warning and confirmation texts for
        ' that dialog come from the hidden fields written by InitUIMsg. For each selected card row
        ' it dissociates the card by its IDTessFid and writes an info entry to the event log. The
        ' entry holds the card code, the client id and the name and surname as currently typed in
        ' the form, not as stored.
        Using Tessere As New TPFidelity.TessereFid(My.Settings.DBParams, Me._PageMethods.GetStringID(Me.Application))
            Dim item As GridDataItem
            For Each item In Me.rgCards.SelectedItems
                ' Rimuove collegamento tessera fidelity con cliente
                Tessere.Dissocia(Integer.Parse(item("IDTessFid").Text))
                TPCommon.Log.WriteLog(TPCommon.Log.LevelType.Info, TPCommon.Log.LoggerType.EventLog, String.Format("Dissociata Tessera '{0}' da cliente '{1} - {2} {3}'", item("Codice").Text, Me.IDClienteFid, Me.txtNome.Text.Trim, Me.txtCognome.Text.Trim), Nothing, Nothing)
                ' Rebind runs once per selected card, reloading the list after every dissociation.
                Me.rgCards.Rebind()
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Links a card, entered by its code, to the current client. hfCodOperazione is set to "1" at
    ''' the start and stays so on every early exit; only a full success puts it back to "0". Because
    ''' Page_Load resets it to "0" before click handlers run, this handler alone can send "1" back
    ''' to the browser.
    ''' </summary>
    Private Sub rbCardCodeConfirm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbCardCodeConfirm.Click
        Dim CardCode As String = Me.txtCardCode.Text.Trim
        Me.hfCodOperazione.Value = "1"

        ' The checks run in this order: empty code, unknown code, card already on this client,
        ' card on another client. Each failure shows an error and stops.
        If String.IsNullOrEmpty(CardCode) Then
            Me.ShowDialog(Me._PageMethods.GetLocString(20000015, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000015, Me.Lingua, Me.Session), MsgType.Error, 130)
            Exit Sub
        End If

        Using Tessere As New TPFidelity.TessereFid(My.Settings.DBParams, Me._PageMethods.GetStringID(Me.Application))
            Dim IDTessera As Integer = Tessere.GetItemID(CardCode)
            ' GetItemID returns -1 for a code with no card.
            If IDTessera.Equals(-1) Then
                Me.ShowDialog(Me._PageMethods.GetLocString(20000027, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000027, Me.Lingua, Me.Session), MsgType.Error, 130)
                Exit Sub
            End If

            ' -1 here means the card has no client yet, so the association may go ahead.
            Dim IDClienteFidAssociato As Integer = Tessere.GetItemIDClienteFid(CardCode)
            If IDClienteFidAssociato = Me.IDClienteFid Then
                ' The message gets the card code as its first format argument, and the taller
                ' window leaves room for it.
                Me.ShowDialog(String.Format(Me._PageMethods.GetLocString(20000028, Me.Lingua, Me.Session), CardCode), Me._PageMethods.GetLocStringWidth(20000028, Me.Lingua, Me.Session), MsgType.Error, 155)
                Exit Sub
            Else
                If IDClienteFidAssociato <> -1 Then
                    Using Clienti As New TPFidelity.ClientiFid(My.Settings.DBParams)
                        Dim anaFid As TPFidelity.ClientiFid.ClienteFid = Clienti.GetItem(IDClienteFidAssociato)
                        ' The message gets the card code, then the name and surname of the client
                        ' who owns the card.
                        Me.ShowDialog(String.Format(Me._PageMethods.GetLocString(20000029, Me.Lingua, Me.Session), CardCode, anaFid.Nome, anaFid.Cognome), Me._PageMethods.GetLocStringWidth(20000029, Me.Lingua, Me.Session), MsgType.Error, 185)
                        Exit Sub
                    End Using
                End If
            End If

            Dim TesseraFid As TPFidelity.TessereFid.TesseraFid
            ' The card is reloaded, assigned to this client with today's issue date, marked as
            ' modified and saved through UpdItem.
            TesseraFid = Tessere.GetItem(IDTessera, -1)
            TesseraFid.IDClienteFid = Me.IDClienteFid
            TesseraFid.DataEmissione = Now.Date
            TesseraFid.Modificato = True
            Tessere.UpdItem(TesseraFid)
            Me.hfCodOperazione.Value = "0"
            Me.txtCardCode.Text = String.Empty
            ' Clears any dialog left open by an earlier failed attempt, so it does not reappear
            ' with the refreshed card list.
            Me.rwDlgMsg.VisibleOnPageLoad = False
            Me.rgCards.Rebind()
        End Using
    End Sub
    ''' <summary>
    ''' Saves the client form. It starts from default values, or from the stored record when
    ''' IDClienteFid is not -1, then copies every form field, trimmed, over it. CheckItem validates
    ''' the result using four boolean settings of the FidelityCliente configuration, numbered 2 to
    ''' 5, each defaulting to False. Each result maps to one localized error message; only No_Error
    ''' writes to the database.
    ''' </summary>
    Private Sub rbSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rbSave.Click
        Using Clienti As New TPFidelity.ClientiFid(My.Settings.DBParams)
            Dim AnaFid As New TPFidelity.ClientiFid.ClienteFid
            AnaFid.SetDefault()
            If Me.IDClienteFid.Equals(-1) = False Then AnaFid = Clienti.GetItem(Me.IDClienteFid)

            ' CShort of SelectedValue needs the numeric codes bound by FillDropDownList; every
            ' drop-down always has a selection, so these casts get a value on every save.
            AnaFid.CodTitolo = CType(CShort(Me.ddlTitolo.SelectedValue), TPFidelity.ClientiFid.Titolo)
            AnaFid.Nome = Me.txtNome.Text.Trim
            AnaFid.Cognome = Me.txtCognome.Text.Trim
            AnaFid.CodSesso = CType(CShort(Me.ddlSesso.SelectedValue), TPFidelity.ClientiFid.Sesso)
            AnaFid.CodStatoCivile = CType(CShort(Me.ddlStatoCivile.SelectedValue), TPFidelity.ClientiFid.StatoCivile)
            AnaFid.CodLivelloIstruzione = CType(CShort(Me.ddlIstruzione.SelectedValue), TPFidelity.ClientiFid.LivelloIstruzione)
            AnaFid.CodProfessione = CType(CShort(Me.ddlProfessione.SelectedValue), TPFidelity.ClientiFid.Professione)
            AnaFid.Telefono1 = Me.txtNumTel.Text.Trim
            AnaFid.Telefono2 = Me.txtNumTel2.Text.Trim
            AnaFid.TelMobile = Me.txtNumTelMobile.Text.Trim
            AnaFid.IndirizzoEMail = Me.txtEMail.Text.Trim
            AnaFid.Indirizzo = Me.txtIndirizzo.Text.Trim
            AnaFid.Citta = Me.txtCitta.Text.Trim
            AnaFid.Prov = Me.txtProv.Text.Trim
            AnaFid.CAP = Me.txtCAP.Text.Trim
            ' An empty date picker leaves DataNascita as it was, either the default or the stored
            ' birth date.
            If Me.rdpDataNascita.SelectedDate.HasValue Then AnaFid.DataNascita = Me.rdpDataNascita.SelectedDate.Value
            AnaFid.CittaNascita = Me.txtCittaNascita.Text.Trim
            AnaFid.Nota = Me.txtNota.Text.Trim

            Dim Config As TPPosConfigurazioni.Configurazioni = Me._PageMethods.GetConfigurazioni(Me.Application)
            Select Case Clienti.CheckItem(AnaFid, Config.GetConfValBoolean(TPPosConfigurazioni.Configurazioni.TipoConf.FidelityCliente, 2, False), Config.GetConfValBoolean(TPPosConfigurazioni.Configurazioni.TipoConf.FidelityCliente, 3, False), Config.GetConfValBoolean(TPPosConfigurazioni.Configurazioni.TipoConf.FidelityCliente, 4, False), Config.GetConfValBoolean(TPPosConfigurazioni.Configurazioni.TipoConf.FidelityCliente, 5, False))
                Case TPFidelity.ClientiFid.CheckItemResult.InvalidGender
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000021, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000021, Me.Lingua, Me.Session), MsgType.Error, 130)
                Case TPFidelity.ClientiFid.CheckItemResult.InvalidBirthDate
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000022, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000022, Me.Lingua, Me.Session), MsgType.Error, 130)
                ' Name, surname and marital status errors share one message.
                Case TPFidelity.ClientiFid.CheckItemResult.InvalidName, TPFidelity.ClientiFid.CheckItemResult.InvalidSurname, TPFidelity.ClientiFid.CheckItemResult.InvalidMaritalStatus
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000023, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000023, Me.Lingua, Me.Session), MsgType.Error, 130)
                Case TPFidelity.ClientiFid.CheckItemResult.InvalidEmailAddress
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000043, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000043, Me.Lingua, Me.Session), MsgType.Error, 130)
                Case TPFidelity.ClientiFid.CheckItemResult.InvalidInstructionLevel
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000044, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000044, Me.Lingua, Me.Session), MsgType.Error, 130)
                Case TPFidelity.ClientiFid.CheckItemResult.Under18Client
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000045, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000045, Me.Lingua, Me.Session), MsgType.Error, 130)
                Case TPFidelity.ClientiFid.CheckItemResult.MissingContacts
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000024, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000024, Me.Lingua, Me.Session), MsgType.Error, 130)
                Case TPFidelity.ClientiFid.CheckItemResult.InvalidPhoneNumber
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000046, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000046, Me.Lingua, Me.Session), MsgType.Error, 130)
                ' A new client is inserted and its id is read back from AnaFid.ID into the hidden
                ' field. Later saves then update the record instead of inserting a duplicate, and
                ' cards and consents attach to it. The consent grid is rebound so it loads the
                ' rows of the new client.
                Case TPFidelity.ClientiFid.CheckItemResult.No_Error
                    If Me.IDClienteFid.Equals(-1) Then
                        Clienti.AddItem(AnaFid)
                        Me.IDClienteFid = AnaFid.ID
                        Me.rgConsensi.Rebind()
                    Else
                        Clienti.UpdItem(AnaFid)
                    End If

                    ' The success message shows on both insert and update.
                    Me.ShowDialog(Me._PageMethods.GetLocString(20000004, Me.Lingua, Me.Session), Me._PageMethods.GetLocStringWidth(20000004, Me.Lingua, Me.Session), MsgType.Info, 130)

                    ' task 2070: dopo un salvataggio con successo abilito i controlli prima disabilitati
                    If Not Me.tbCards.Enabled Then Me.tbCards.Enabled = True
                    If Not Me.rgConsensi.Enabled Then Me.rgConsensi.Enabled = True
            End Select
            ' This only drops the local reference to the configuration.
            Config = Nothing
        End Using
    End Sub
    ''' <summary>
    ''' Sets every visible caption from the session language on the first request only; the controls
    ''' keep their text on postbacks. lblNumTel and lblNumTel2 share one string, as do lblCitta and
    ''' lblCittaNascita. The toolbar items are found by the values "Associa" and "Dissocia", and
    ''' FindItemByValue returns Nothing for a missing value, so these values must match the page
    ''' markup.
    ''' </summary>
    Private Sub InitUI()
        Dim Lang As TPBase.Enumerati.CodLingua = Me._PageMethods.GetLinguaUtente(Me.Session)

        Me.lgdResidenza.InnerText = Me._PageMethods.GetLocString(10000056, Lang, Me.Session)
        Me.lgdNascita.InnerText = Me._PageMethods.GetLocString(10000057, Lang, Me.Session)
        Me.lgConsensi.InnerText = Me._PageMethods.GetLocString(10000083, Lang, Me.Session)
        Me.lgTessere.InnerText = Me._PageMethods.GetLocString(10000084, Lang, Me.Session)

        Me.lblTitolo.Text = Me._PageMethods.GetLocString(10000045, Lang, Me.Session)
        Me.lblNome.Text = Me._PageMethods.GetLocString(10000006, Lang, Me.Session)
        Me.lblCognome.Text = Me._PageMethods.GetLocString(10000005, Lang, Me.Session)
        Me.lblSesso.Text = Me._PageMethods.GetLocString(10000049, Lang, Me.Session)
        Me.lblStatoCivile.Text = Me._PageMethods.GetLocString(10000050, Lang, Me.Session)
        Me.lblIstruzione.Text = Me._PageMethods.GetLocString(10000051, Lang, Me.Session)
        Me.lblProfessione.Text = Me._PageMethods.GetLocString(10000052, Lang, Me.Session)
        Me.lblNumTel.Text = Me._PageMethods.GetLocString(10000053, Lang, Me.Session)
        Me.lblNumTel2.Text = Me._PageMethods.GetLocString(10000053, Lang, Me.Session)
        Me.lblNumTelMobile.Text = Me._PageMethods.GetLocString(10000054, Lang, Me.Session)
        Me.lblEMail.Text = Me._PageMethods.GetLocString(10000055, Lang, Me.Session)
        Me.lblNota.Text = Me._PageMethods.GetLocString(10000063, Lang, Me.Session)
        Me.lblCitta.Text = Me._PageMethods.GetLocString(10000058, Lang, Me.Session)
        Me.lblProv.Text = Me._PageMethods.GetLocString(10000059, Lang, Me.Session)
        Me.lblCAP.Text = Me._PageMethods.GetLocString(10000060, Lang, Me.Session)
        Me.lblIndirizzo.Text = Me._PageMethods.GetLocString(10000061, Lang, Me.Session)
        Me.lblCittaNascita.Text = Me._PageMethods.GetLocString(10000058, Lang, Me.Session)
        Me.lblDataNascita.Text = Me._PageMethods.GetLocString(10000062, Lang, Me.Session)

        Me.tbCards.Items.FindItemByValue("Associa").Text = Me._PageMethods.GetLocString(10000064, Lang, Me.Session)
        Me.tbCards.Items.FindItemByValue("Dissocia").Text = Me._PageMethods.GetLocString(10000065, Lang, Me.Session)

        Me.rbSave.Text = Me._PageMethods.GetLocString(10000037, Lang, Me.Session)

        Me.lblCardCode.Text = Me._PageMethods.GetLocString(10000031, Lang, Me.Session)
        Me.rbCardCodeConfirm.Text = Me._PageMethods.GetLocString(10000003, Lang, Me.Session)

        Me.rbDlgQuestionYes.Text = Me._PageMethods.GetLocString(10000069, Lang, Me.Session)
        Me.rbDlgQuestionNo.Text = Me._PageMethods.GetLocString(10000070, Lang, Me.Session)
    End Sub
    ''' <summary>
    ''' Registers four hidden fields with the card-removal warning and confirmation texts and their
    ''' widths, for use by client-side script. It runs on every request, postbacks included, because
    ''' fields registered through ClientScript are written anew on each render.
    ''' </summary>
    Private Sub InitUIMsg()
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelTessFidRemove", Me._PageMethods.GetLocString(20000030, Me.Lingua, Me.Session))
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_WarnSelTessFidRemoveWidth", Me._PageMethods.GetLocStringWidth(20000030, Me.Lingua, Me.Session).ToString)
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_ConfirmTessFidRemove", Me._PageMethods.GetLocString(20000031, Me.Lingua, Me.Session))
        Me.Page.ClientScript.RegisterHiddenField("hfMsg_ConfirmTessFidRemoveWidth", Me._PageMethods.GetLocStringWidth(20000031, Me.Lingua, Me.Session).ToString)
    End Sub
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' On every request the hidden fields are registered and hfCodOperazione is reset to "0". Load
    ''' runs before the button click handlers, so rbCardCodeConfirm_Click can still set it to "1".
    ''' The first request builds the captions and reads the query parameters: a missing ID or
    ''' IDUtente becomes -1, and a non-numeric value makes CInt throw. It then fills the lists and
    ''' shows either NotSpecified defaults or the stored record.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.InitUIMsg()

        ' HIDDEN FIELDS
        Me.hfCodOperazione.Value = "0"

        If Me.IsPostBack = False Then
            ' Inizializzazione interfaccia utente
            Me.InitUI()

            ' Parametri Query String
            Me.IDClienteFid = If(Request.QueryString("ID") Is Nothing, -1, CInt(Request.QueryString("ID")))
            Me.IDUtente = If(Request.QueryString("IDUtente") Is Nothing, -1, CInt(Request.QueryString("IDUtente")))
            Me.Lingua = CType(If(Request.QueryString("Language") IsNot Nothing, CShort(Request.QueryString("Language")), -1), TPBase.Enumerati.CodLingua)

            ' Controlli pagina
            Me.FillDropDownList()
            ' ToString("D") writes the enum's numeric value as text, matching the Codice values
            ' bound as DataValueField.
            If Me.IDClienteFid.Equals(-1) Then
                ' Inserimento: imposto valori di default
                Me.ddlTitolo.SelectedValue = TPFidelity.ClientiFid.Titolo.NotSpecified.ToString("D")
                Me.ddlSesso.SelectedValue = TPFidelity.ClientiFid.Sesso.NotSpecified.ToString("D")
                Me.ddlStatoCivile.SelectedValue = TPFidelity.ClientiFid.StatoCivile.NotSpecified.ToString("D")
                Me.ddlIstruzione.SelectedValue = TPFidelity.ClientiFid.LivelloIstruzione.NotSpecified.ToString("D")
                Me.ddlProfessione.SelectedValue = TPFidelity.ClientiFid.Professione.NotSpecified.ToString("D")
            Else
                ' Modifica: recupero dati dal db
                Using Clienti As New TPFidelity.ClientiFid(My.Settings.DBParams)
                    ' Each stored code is selected the same way, so a code missing from the lookup
                    ' list cannot be selected in the drop-down.
                    Dim ClienteFid As TPFidelity.ClientiFid.ClienteFid = Clienti.GetItem(Me.IDClienteFid)

                    Me.ddlTitolo.SelectedValue = ClienteFid.CodTitolo.ToString("D")
                    Me.txtNome.Text = ClienteFid.Nome
                    Me.txtCognome.Text = ClienteFid.Cognome
                    Me.ddlSesso.SelectedValue = ClienteFid.CodSesso.ToString("D")
                    Me.ddlStatoCivile.SelectedValue = ClienteFid.CodStatoCivile.ToString("D")
                    Me.ddlIstruzione.SelectedValue = ClienteFid.CodLivelloIstruzione.ToString("D")
                    Me.ddlProfessione.SelectedValue = ClienteFid.CodProfessione.ToString("D")
                    Me.txtNumTel.Text = ClienteFid.Telefono1
                    Me.txtNumTel2.Text = ClienteFid.Telefono2
                    Me.txtNumTelMobile.Text = ClienteFid.TelMobile
                    Me.txtEMail.Text = ClienteFid.IndirizzoEMail
                    Me.txtIndirizzo.Text = ClienteFid.Indirizzo
                    Me.txtCitta.Text = ClienteFid.Citta
                    Me.txtProv.Text = ClienteFid.Prov
                    Me.txtCAP.Text = ClienteFid.CAP
                    ' 1 January 1900 means no birth date is stored, so the picker is left empty in
                    ' that case.
                    If ClienteFid.DataNascita <> New DateTime(1900, 1, 1) Then Me.rdpDataNascita.SelectedDate = ClienteFid.DataNascita
                    Me.txtCittaNascita.Text = ClienteFid.CittaNascita
                    Me.txtNota.Text = ClienteFid.Nota
                End Using
            End If

            ' task 2070
            ' I controlli qui disabilitati saranno abilitati solo dopo aver eseguito a buon fine il 1° salvataggio del cliente
            Me.tbCards.Enabled = If(Me.IDClienteFid.Equals(-1), False, True)
            Me.rgConsensi.Enabled = If(Me.IDClienteFid.Equals(-1), False, True)
        End If
    End Sub
#End Region

End Class
