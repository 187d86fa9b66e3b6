Imports TPBase.Utility
Imports TPPosConfigurazioni
Imports TPFidelity
Imports TPAnag
Imports TPBase

Partial Class LoyaltyTessera
    Inherits System.Web.UI.Page

    Public Property IDTessFid As Integer
        Get
            ' Before the first load stores a value, the ViewState entry is Nothing and CType turns
            ' it into 0.
            Return CType(ViewState("IDTessFid"), Integer)
        End Get
        Set(ByVal value As Integer)
            ' The value lives in ViewState so the card ID read from the query string on the first
            ' request is still there on the postback that saves it.
            ViewState("IDTessFid") = value
        End Set
    End Property

    ''' <summary>
    ''' This is paired with IDTessFid in every GetItem call on the page.
    ''' </summary>
    Public Property IDUtente As Integer
        Get
            Return CType(ViewState("IDUtene"), Integer)
        End Get
        Set(ByVal value As Integer)
            ' The key is read and written with the same spelling, so getter and setter stay
            ' consistent.
            ViewState("IDUtene") = value
        End Set
    End Property

    ''' <summary>
    ''' This language code is passed to every localized-string call.
    ''' </summary>
    Public Property Lingua As TPBase.Enumerati.CodLingua
        Get
            Return CType(ViewState("LinguaUtene"), TPBase.Enumerati.CodLingua)
        End Get
        Set(ByVal value As TPBase.Enumerati.CodLingua)
            ViewState("LinguaUtene") = value
        End Set
    End Property

    ''' <summary>
    ''' One helper instance is shared by every method for session, configuration and localization
    ''' lookups.
    ''' </summary>
    Private _PageMethods As New PageMethods

    Private Sub FillDDLStati()
        Dim objInfoComuni As TPBase.InfoComuni = _PageMethods.InfoComuni(Lingua, Session)

        Dim Campi() As String = {"Codice", "Descrizione"}
        ddlStato.DataValueField = Campi(0)
        ddlStato.DataTextField = Campi(1)
        ' Rows come from the in-memory common-info list filtered to CodTipo 22. Their Codice
        ' values must match the numeric values of TessereFid.Stato, because Page_Load selects by
        ' that number and the save handler converts the selected code back to the enum.
        ddlStato.DataSource = objInfoComuni.OnMemoryItemList("CodTipo = 22", Nothing)
        ddlStato.DataBind()

        objInfoComuni = Nothing
    End Sub

    Private Sub FillDDLCategorie()
        Using objCategorie As New TPFidelity.CategorieTessFid(My.Settings.DBParams)
            Dim Campi() As String = {"IDCategoriaTessFid", "Codice", "Descrizione"}
            ddlCategoria.DataValueField = Campi(0)
            ddlCategoria.DataTextField = Campi(2)
            ' There is no filter, so every category is listed, ordered by description. The value
            ' is the ID and the text is the description.
            ddlCategoria.DataSource = objCategorie.ItemList(Campi, Nothing, "Descrizione")
            ddlCategoria.DataBind()
        End Using
    End Sub

    Private Sub FillDDLCircuiti()
        Using objCircuiti As New TPFidelity.CircuitiTessFid(My.Settings.DBParams)
            Dim Campi() As String = {"IDCircuitoTessFid", "Codice", "Descrizione"}
            ddlCircuito.DataValueField = Campi(0)
            ddlCircuito.DataTextField = Campi(2)
            ddlCircuito.DataSource = objCircuiti.ItemList(Campi, Nothing, "Descrizione")
            ddlCircuito.DataBind()
        End Using
    End Sub

    Private Sub FillDDLPuntiVendita()
        ' When the configuration flag is True, the list is disabled and never filled. Its
        ' SelectedValue then stays empty, so saving leaves the card's point of sale untouched.
        ddlPuntiVendita.Enabled = Not _PageMethods.GetConfigurazioni(Application).GetConfValBoolean(Configurazioni.TipoConf.DatiUtenteManagerCronos, TPPosConfigurazioni.Configurazioni.CodConf.DatiUtenteManagerCronos_CodGruppoPV, False)

        If ddlPuntiVendita.Enabled Then
            Using objPV As New TPAnag.PuntiVendita(My.Settings.DBParams)
                Dim Campi() As String = {"IDPV", "Codice", "Descrizione"}
                Dim Filtro As String = Nothing

                ' In base ai permessi dell'utente
                Dim sTmp() As String = _PageMethods.GetIDPVVisioneDati(Session)
                ' The list is restricted only when the user has visible point-of-sale IDs. For
                ' example, {"3","7"} gives "IDPV IN (3,7)". With none, Filtro stays Nothing and
                ' every point of sale is listed.
                If sTmp IsNot Nothing AndAlso sTmp.Length > 0 Then
                    Filtro = String.Format("{0} IN ({1})", Campi(0), String.Join(",", sTmp))
                End If
                sTmp = Nothing

                ddlPuntiVendita.DataValueField = Campi(0)
                ddlPuntiVendita.DataTextField = Campi(2)
                ddlPuntiVendita.DataSource = objPV.ItemList(Campi, Filtro, "Descrizione")
                ddlPuntiVendita.DataBind()
            End Using
        End If
    End Sub

    Private Sub rbSave_Click(sender As Object, e As EventArgs) Handles rbSave.Click
        Dim StringID As String = _PageMethods.GetStringID(Application)

        Using objTesseraFid As New TPFidelity.TessereFid(My.Settings.DBParams, StringID)
            ' The record is reloaded from the database and only the fields edited here are
            ' overwritten, so every other field is saved with its stored value.
            Dim tmpValue As TPFidelity.TessereFid.TesseraFid = objTesseraFid.GetItem(IDTessFid, IDUtente)

            ' Punto vendita
            If Not String.IsNullOrEmpty(ddlPuntiVendita.SelectedValue) Then
                ' Each field is changed only when its list has a selection. An empty list leaves
                ' the stored value as it was.
                tmpValue.IDPV = Integer.Parse(ddlPuntiVendita.SelectedValue)
            End If

            ' Stato
            If Not String.IsNullOrEmpty(ddlStato.SelectedValue) Then
                ' The selected numeric code string is converted to the enum. For example, "2"
                ' becomes the Stato member whose value is 2.
                tmpValue.Stato = CType(ddlStato.SelectedValue, TPFidelity.TessereFid.Stato)
            End If

            ' Categoria
            If Not String.IsNullOrEmpty(ddlCategoria.SelectedValue) Then
                tmpValue.IDCategoriaTessFid = CType(ddlCategoria.SelectedValue, Integer)
            End If

            ' Circuito
            If Not String.IsNullOrEmpty(ddlCircuito.SelectedValue) Then
                tmpValue.IDCircuitoTessFid = CType(ddlCircuito.SelectedValue, Integer)
            End If

            ' Scadenza
            tmpValue.DataScadenza = CType(rdpScadenza.SelectedDate, Date)

            ' The update runs only after every field has been assigned.
            objTesseraFid.UpdItem(tmpValue)

            ' Messaggio di operazione corretta
            lblDlgMsg.Text = _PageMethods.GetLocString(20000004, Lingua, Session)
            imgDlgMsg.ImageUrl = "~/Images/Dialogs/Info48.png"
            ' The dialog width grows with the message. For example, a text width of 200 gives 260.
            rwDlgMsg.Width = 60 + _PageMethods.GetLocStringWidth(20000004, Lingua, Session)
            rwDlgMsg.Height = 130
            rwDlgMsg.VisibleOnPageLoad = True
        End Using
    End Sub

    ''' <summary>
    ''' Each label text is looked up by a numeric key in the current language.
    ''' </summary>
    Private Sub InitUI()
        Me.lblPuntoVendita.Text = _PageMethods.GetLocString(10000008, Lingua, Session)
        Me.lblStato.Text = _PageMethods.GetLocString(10000010, Lingua, Session)
        Me.lblCategoria.Text = _PageMethods.GetLocString(10000011, Lingua, Session)
        Me.lblCircuito.Text = _PageMethods.GetLocString(10000012, Lingua, Session)

        Me.lblCreazione.Text = _PageMethods.GetLocString(10000034, Lingua, Session)
        Me.lblEmissione.Text = _PageMethods.GetLocString(10000035, Lingua, Session)
        Me.lblScadenza.Text = _PageMethods.GetLocString(10000036, Lingua, Session)
        Me.lblPrimaSpesa.Text = _PageMethods.GetLocString(10000040, Lingua, Session)
        Me.lblUltimaSpesa.Text = _PageMethods.GetLocString(10000041, Lingua, Session)
        Me.lblTesseraMadre.Text = _PageMethods.GetLocString(10000013, Lingua, Session)

        Me.rbSave.Text = _PageMethods.GetLocString(10000037, Lingua, Session)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.IsPostBack Then
            ' Every postback hides the dialog again, so the confirmation shows only in the
            ' response to the save that set it visible.
            Me.rwDlgMsg.VisibleOnPageLoad = False
        Else
            ' A missing ID or IDUtente becomes -1. Lingua also falls back to -1 when Language is
            ' absent.
            Me.IDTessFid = If(Request.QueryString("ID") Is Nothing, -1, CInt(Request.QueryString("ID")))
            Me.IDUtente = If(Request.QueryString("IDUtente") Is Nothing, -1, CInt(Request.QueryString("IDUtente")))
            Me.Lingua = If(Request.QueryString("Language") IsNot Nothing, CShort(Request.QueryString("Language")), -1)

            ' Inizializzo la UI
            InitUI()

            ' Riempio le combobox
            FillDDLPuntiVendita()
            ' The lists are bound before the record is read, because the SelectedValue assignments
            ' below need their items to be present.
            FillDDLStati()
            FillDDLCategorie()
            FillDDLCircuiti()

            Dim StringID As String = _PageMethods.GetStringID(Application)

            Using objTessFid As New TPFidelity.TessereFid(My.Settings.DBParams, StringID)
                Dim tmpValue As TPFidelity.TessereFid.TesseraFid = objTessFid.GetItem(IDTessFid, IDUtente)
                ' The values are HTML-encoded because the label renders markup, with the <br/>
                ' splitting the code and state from the name.
                lblInfo.Text = String.Format("{0} ({1})<br/>{2}{3}{4}", Server.HtmlEncode(tmpValue.Codice), Server.HtmlEncode(tmpValue.DescrStato), Server.HtmlEncode(tmpValue.Nome), Space(1), Server.HtmlEncode(tmpValue.Cognome))
                ' An IDPV of -1 means the card has no point of sale, so the list keeps its default
                ' selection.
                If tmpValue.IDPV <> -1 Then ddlPuntiVendita.SelectedValue = tmpValue.IDPV.ToString
                ' The "D" format yields the plain decimal number, matching the Codice values bound
                ' in FillDDLStati.
                ddlStato.SelectedValue = CType(tmpValue.Stato, Short).ToString("D")
                ddlCategoria.SelectedValue = tmpValue.IDCategoriaTessFid.ToString
                ddlCircuito.SelectedValue = tmpValue.IDCircuitoTessFid.ToString
                ' Dates use a fixed day/month/year format whatever the culture.
                lblPrimaSpesaInfo.Text = tmpValue.DataPrimaSpesa.ToString("dd/MM/yyyy")
                lblUltimaSpesaInfo.Text = tmpValue.DataUltimaSpesa.ToString("dd/MM/yyyy")
                lblCreazioneInfo.Text = tmpValue.DataCreazione.ToString("dd/MM/yyyy")
                lblEmissioneInfo.Text = tmpValue.DataEmissione.ToString("dd/MM/yyyy")
                ' The expiry date goes into the picker because it is the only date the save
                ' handler writes back.
                rdpScadenza.SelectedDate = tmpValue.DataScadenza
                lblTesseraMadreInfo.Text = tmpValue.CodTessFidMadre
            End Using
        End If
    End Sub
End Class
