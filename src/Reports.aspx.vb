' Code-behind for a page that turns wizard input into PDF reports. Two grids list sales points and
' collection campaigns, and several wizard steps collect a card code, date ranges and value
' bounds. Each step's Next button reads the chosen report ID from HiddenField1 and calls the
' one-argument ShowReport. That method picks a .frx template, gathers the inputs as ReportParam
' pairs, and passes them to the three-argument ShowReport. The three-argument overload fills and
' prepares the report, exports it to a uniquely named PDF, and hands its relative URL to
' MetodiAccessori.OpenWindows. Page_Load registers localized messages as hidden fields on every
' request, but sets control captions only on the first load.
Imports TPSqlServer
Imports TPPosConfigurazioni
Imports System.Math
Imports TPBase
Imports TPBase.Enumerati
Imports TPTelerikWebCode

Imports TPCommon.Stringhe

Imports FastReport
Imports FastReport.Export
Imports FastReport.Export.Pdf
Imports Telerik.Web.UI


Public Class Reports
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Name/value pair handed to FastReport's SetParameterValue; Name must match a parameter
    ''' defined in the loaded .frx template.
    ''' </summary>
    Private Structure ReportParam
        Public Name As String
        Public Value As Object

        Public Sub New(ByVal Name As String, ByVal Value As Object)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the helper that supplies the user's language, localized strings and the value sent as
    ''' the PassPhrase report parameter; each page instance gets its own.
    ''' </summary>
    Private _PageMethods As New PageMethods


    ''' <summary>
    ''' Runs once per bound row. It enables the RowSel checkbox so the user can tick sales points,
    ''' and GetSelIDsPV later reads those ticks back.
    ''' </summary>
    Private Sub rgWizardPuntiVendita_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles rgWizardPuntiVendita.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim di As GridDataItem = TryCast(e.Item, GridDataItem)

            ' Assumes the first control in the RowSel cell is a CheckBox; any other control makes
            ' CType throw.
            CType(di("RowSel").Controls(0), CheckBox).Enabled = True
        End If
    End Sub

    Private Sub rgWizardPuntiVendita_Init(sender As Object, e As EventArgs) Handles rgWizardPuntiVendita.Init
        RadGridLayout.Customize(rgWizardPuntiVendita)

        ' The user's language picks every caption below, and the same lookup is repeated in each
        ' Init handler and in InitUI.
        Dim CodLingua As CodLingua = _PageMethods.GetLinguaUtente(Session)

        ' ColList, ColWidth, ColCaption, FormatString and ColEditable line up by index. Adding a column
        ' means extending all five arrays at the same position.
        Dim ColList As String() = {"IDPV", "Codice", "Descrizione"}
        Dim ColWidth As Short() = {0, 100, -1}
        Dim ColCaption As String() = {String.Empty, _PageMethods.GetLocString(10000004, CodLingua, Session), _PageMethods.GetLocString(10000071, CodLingua, Session)}
        Dim FormatString As String() = {String.Empty, String.Empty, String.Empty}
        Dim ColEditable As Boolean() = {False, False, False}

        ' The column arrays must name the same fields as the ColList in
        ' rgWizardPuntiVendita_NeedDataSource, or columns will not bind to data.
        RadGridLayout.ApplyStile(rgWizardPuntiVendita.MasterTableView, ColList, ColWidth, ColCaption, FormatString, ColEditable, False, -1, False, False, False, 20, False, Nothing, Nothing, False, True)
    End Sub

    Private Sub rgWizardPuntiVendita_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles rgWizardPuntiVendita.NeedDataSource
        ' The Using block disposes the data-access object once ItemList has returned the rows.
        Using Tab As New TPAnag.PuntiVendita(My.Settings.DBParams)
            ' Kept in step with the ColList in rgWizardPuntiVendita_Init; GetSelIDsPV reads the
            ' IDPV cell by this name.
            Dim ColList As String() = {"IDPV", "Codice", "Descrizione"}

            rgWizardPuntiVendita.DataSource = Tab.ItemList(ColList, Nothing, "Codice")
        End Using
    End Sub

    ''' <summary>
    ''' Collects the IDPV text of every ticked row. It starts from an empty array, whose upper bound
    ''' is -1, so the first match grows the array to one element at index 0. Example: rows with IDPV
    ''' 3 and 7 ticked give {"3","7"}, which ShowReport later joins as "3,7"; with nothing ticked
    ''' the result stays empty and joins to an empty string.
    ''' </summary>
    Private Function GetSelIDsPV() As String()
        Dim SelIDsPV As String() = {}

        For Each di As GridDataItem In rgWizardPuntiVendita.Items
            If CType(di("RowSel").Controls(0), CheckBox).Checked Then
                ' ReDim Preserve keeps earlier IDs while adding one slot at the end.
                ReDim Preserve SelIDsPV(SelIDsPV.GetUpperBound(0) + 1)
                SelIDsPV(SelIDsPV.GetUpperBound(0)) = di("IDPV").Text
            End If
        Next

        Return SelIDsPV
    End Function


    Private Sub rgWizardRaccolteFid_Init(sender As Object, e As EventArgs) Handles rgWizardRaccolteFid.Init
        RadGridLayout.Customize(rgWizardRaccolteFid)

        Dim CodLingua As CodLingua = _PageMethods.GetLinguaUtente(Session)

        Dim ColList As String() = {"IDRaccoltaFid", "Codice", "Descrizione", "DataInizio", "DataFine"}
        Dim ColWidth As Short() = {0, 80, -1, 80, 80}
        Dim ColCaption As String() = {String.Empty, _PageMethods.GetLocString(10000004, CodLingua, Session), _PageMethods.GetLocString(10000071, CodLingua, Session), _PageMethods.GetLocString(10000072, CodLingua, Session), _PageMethods.GetLocString(10000073, CodLingua, Session)}
        ' Only the two date columns get a format, which shows day/month/year; the first three
        ' columns pass empty strings.
        Dim FormatString As String() = {String.Empty, String.Empty, String.Empty, "{0:dd/MM/yyyy}", "{0:dd/MM/yyyy}"}
        Dim ColEditable As Boolean() = {False, False, False, False, False}

        RadGridLayout.ApplyStile(rgWizardRaccolteFid.MasterTableView, ColList, ColWidth, ColCaption, FormatString, ColEditable, False, -1, False, False, False, 20, False, Nothing, Nothing, False, False)
    End Sub

    Private Sub rgWizardRaccolteFid_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles rgWizardRaccolteFid.NeedDataSource
        ' The columns match the ColList in rgWizardRaccolteFid_Init, and ShowReport reads
        ' IDRaccoltaFid from the selected row by that name.
        Using Tab As New TPFidelity.RaccolteFid(My.Settings.DBParams)
            Dim ColList As String() = {"IDRaccoltaFid", "Codice", "Descrizione", "DataInizio", "DataFine"}

            rgWizardRaccolteFid.DataSource = Tab.ItemList(ColList, Nothing, "DataFine")
        End Using
    End Sub


    Private Sub rbWizardRaccolteFidNext_Click(sender As Object, e As EventArgs) Handles rbWizardRaccolteFidNext.Click
        ' HiddenField1 holds the report ID chosen on the page; this step only acts when that ID is
        ' the card-statement report.
        Dim CurReportID As String = HiddenField1.Value

        If CurReportID = "RptEstrattoContoTesseraFid" Then
            ShowReport(HiddenField1.Value)
        End If
    End Sub

    ''' <summary>
    ''' Last step of the two-period comparison report: it acts only when HiddenField1 names
    ''' RptClientiCrescitaFlessione.
    ''' </summary>
    Private Sub rbWizardDoubleDateIntervalNext_Click(sender As Object, e As EventArgs) Handles rbWizardDoubleDateIntervalNext.Click
        Dim CurReportID As String = HiddenField1.Value

        If CurReportID = "RptClientiCrescitaFlessione" Then
            ShowReport(HiddenField1.Value)
        End If
    End Sub

    ''' <summary>
    ''' Last step of the active-cards report, which reaches ShowReport only after dates and value
    ''' bounds are set.
    ''' </summary>
    Private Sub rbWizardValueIntervalNext_Click(sender As Object, e As EventArgs) Handles rbWizardValueIntervalNext.Click
        Dim CurReportID As String = HiddenField1.Value

        If CurReportID = "RptTessereAttivePeriodo" Then
            ShowReport(HiddenField1.Value)
        End If
    End Sub


    ''' <summary>
    ''' Loads the template from an app-relative path, points its first data connection at the
    ''' configured database, and applies the parameters in array order. It exports a PDF only when
    ''' Prepare returns True, but calls OpenWindows with the relative URL in either case.
    ''' </summary>
    Private Sub ShowReport(ByVal ReportFullFileName As String, ByVal ReportParams As ReportParam(), Optional ByVal NumCopie As Int16 = 1)
        ' The timestamp has 17 digits, so Long.Parse cannot overflow: Long holds up to 19 digits.
        ' The PDF name changes with the clock, and the GUID after it keeps apart the names of
        ' requests made within the same clock tick.
        Dim RelPDFFileName As String = String.Format("~/RptFiles/RPT{0}{1}.pdf", Base36Encode(Long.Parse(Now.ToString("yyMMddHHmmssfffff"))), Guid.NewGuid().ToString("N"))
        Dim PDFFileName As String = Server.MapPath(RelPDFFileName)

        Using Report As New Report

            Report.Load(Server.MapPath(ReportFullFileName))
            ' The template must define at least one connection, because Connections(0) is replaced
            ' with the connection string built from My.Settings.DBParams.
            Report.Report.Dictionary.Connections(0).ConnectionString = New TPSqlServer.MSSqlServer().GetConnString(My.Settings.DBParams)

            For Each RepParam As ReportParam In ReportParams
                Report.Report.SetParameterValue(RepParam.Name, RepParam.Value)
            Next

            ' Prepare builds the report pages from the data; Export then writes them to the
            ' physical path from Server.MapPath.
            If Report.Prepare Then
                Report.Export(New PDFExport, PDFFileName)
            End If
        End Using

        ' The relative "~/RptFiles/..." path, not the physical one, is what gets passed on to the
        ' window-opening helper.
        Dim MA As New MetodiAccessori
        MA.OpenWindows(Me, RelPDFFileName)
    End Sub

    ''' <summary>
    ''' Maps a report ID to its template and parameter list. An ID that matches no Case does
    ''' nothing. Each case reads its inputs straight from the wizard controls, so those steps must
    ''' have been completed first.
    ''' </summary>
    Private Sub ShowReport(ByVal ReportID As String)
        Select Case ReportID
            Case "RptEstrattoContoTesseraFid"
                Dim CardCode As String = txtWizardCardCode.Text.Trim
                ' Needs a selected campaign row; with none, SelectedItems(0) throws, and
                ' non-numeric cell text makes Integer.Parse throw.
                Dim IDRaccoltaFid As Integer = Integer.Parse(rgWizardRaccolteFid.SelectedItems(0)("IDRaccoltaFid").Text)

                ' Builds an app-relative template path under ~/Reports/Fidelity; the overload
                ' called below resolves it with Server.MapPath.
                Dim ReportFullFileName As String = IO.Path.Combine(IO.Path.Combine("~/Reports", "Fidelity"), "EstrattoContoTesseraRaccolta.frx")
                Dim ReportParams As New List(Of ReportParam)

                ReportParams.Add(New ReportParam("CodTessera", CardCode))
                ReportParams.Add(New ReportParam("IDRaccoltaFid", IDRaccoltaFid))
                ' The same PassPhrase parameter is added in every case, taken from GetStringID on
                ' the Application object.
                ReportParams.Add(New ReportParam("PassPhrase", _PageMethods.GetStringID(Application)))

                ShowReport(ReportFullFileName, ReportParams.ToArray)

            Case "RptTessereAttivePeriodo"
                Dim IDsPV As String() = GetSelIDsPV()
                ' SelectedDate is nullable, so .Value throws InvalidOperationException when no
                ' date is picked; both pickers must have a value.
                Dim DataInizio As DateTime = rdpWizardDateIntervalInizio.SelectedDate.Value
                Dim DataFine As DateTime = rdpWizardDateIntervalFine.SelectedDate.Value
                ' The numeric boxes' values are converted to Decimal here, and both bounds must be
                ' set before this step.
                Dim ValSpesaMin As Decimal = rntbWizardValueIntervalInizio.Value
                Dim ValSpesaMax As Decimal = rntbWizardValueIntervalFine.Value

                Dim ReportFullFileName As String = IO.Path.Combine(IO.Path.Combine("~/Reports", "Fidelity"), "TessereAttivePeriodo.frx")
                Dim ReportParams As New List(Of ReportParam)

                ' The sales-point IDs go to the report as one comma-separated string, such as
                ' "3,7", and not as a list.
                ReportParams.Add(New ReportParam("IDPuntiVendita", String.Join(",", IDsPV)))
                ' Dates are sent as eight-digit yyyyMMdd text, so the report gets a fixed layout
                ' whatever the server culture.
                ReportParams.Add(New ReportParam("DataInizio", DataInizio.ToString("yyyyMMdd")))
                ReportParams.Add(New ReportParam("DataFine", DataFine.ToString("yyyyMMdd")))
                ReportParams.Add(New ReportParam("ValSpesaMin", ValSpesaMin))
                ReportParams.Add(New ReportParam("ValSpesaMax", ValSpesaMax))
                ReportParams.Add(New ReportParam("PassPhrase", _PageMethods.GetStringID(Application)))

                ShowReport(ReportFullFileName, ReportParams.ToArray)

            Case "RptClientiCrescitaFlessione"
                Dim IDsPV As String() = GetSelIDsPV()
                ' Two separate ranges are read, one from each pair of pickers, and each picker
                ' needs a selected date, as in the case above.
                Dim DataInizio1 As DateTime = rdpWizardDoubleDateIntervalInizio1.SelectedDate.Value
                Dim DataFine1 As DateTime = rdpWizardDoubleDateIntervalFine1.SelectedDate.Value
                Dim DataInizio2 As DateTime = rdpWizardDoubleDateIntervalInizio2.SelectedDate.Value
                Dim DataFine2 As DateTime = rdpWizardDoubleDateIntervalFine2.SelectedDate.Value

                Dim ReportFullFileName As String = IO.Path.Combine(IO.Path.Combine("~/Reports", "Fidelity"), "ClientiCrescitaFlessione.frx")
                Dim ReportParams As New List(Of ReportParam)

                ReportParams.Add(New ReportParam("IDPuntiVendita", String.Join(",", IDsPV)))
                ReportParams.Add(New ReportParam("DataInizio1", DataInizio1.ToString("yyyyMMdd")))
                ReportParams.Add(New ReportParam("DataFine1", DataFine1.ToString("yyyyMMdd")))
                ReportParams.Add(New ReportParam("DataInizio2", DataInizio2.ToString("yyyyMMdd")))
                ReportParams.Add(New ReportParam("DataFine2", DataFine2.ToString("yyyyMMdd")))
                ReportParams.Add(New ReportParam("PassPhrase", _PageMethods.GetStringID(Application)))

                ShowReport(ReportFullFileName, ReportParams.ToArray)
        End Select
    End Sub


    ''' <summary>
    ''' Sets the page title and the captions of every wizard step. It runs only on the first load,
    ''' because view state carries the Text of these controls across postbacks.
    ''' </summary>
    Private Sub InitUI()
        Dim CodLingua As CodLingua = _PageMethods.GetLinguaUtente(Session)

        lblPageTitle.Text = _PageMethods.GetLocString(10000081, CodLingua, Session)

        lblWizardCardCode.Text = _PageMethods.GetLocString(10000031, CodLingua, Session)
        ' Every step reuses message 10000074 for Prev and 10000075 for Next, and the ranges reuse
        ' 10000079 and 10000080 for start and end.
        rbWizardCardCodePrev.Text = _PageMethods.GetLocString(10000074, CodLingua, Session)
        rbWizardCardCodeNext.Text = _PageMethods.GetLocString(10000075, CodLingua, Session)

        rbWizardRaccolteFidPrev.Text = _PageMethods.GetLocString(10000074, CodLingua, Session)
        rbWizardRaccolteFidNext.Text = _PageMethods.GetLocString(10000075, CodLingua, Session)

        rbWizardPuntiVenditaPrev.Text = _PageMethods.GetLocString(10000074, CodLingua, Session)
        rbWizardPuntiVenditaNext.Text = _PageMethods.GetLocString(10000075, CodLingua, Session)

        lblWizardDateIntervalInizio.Text = _PageMethods.GetLocString(10000079, CodLingua, Session)
        lblWizardDateIntervalFine.Text = _PageMethods.GetLocString(10000080, CodLingua, Session)
        rbWizardDateIntervalPrev.Text = _PageMethods.GetLocString(10000074, CodLingua, Session)
        rbWizardDateIntervalNext.Text = _PageMethods.GetLocString(10000075, CodLingua, Session)

        lblWizardDoubleDateIntervalInizio1.Text = _PageMethods.GetLocString(10000079, CodLingua, Session)
        lblWizardDoubleDateIntervalFine1.Text = _PageMethods.GetLocString(10000080, CodLingua, Session)
        lblWizardDoubleDateIntervalInizio2.Text = _PageMethods.GetLocString(10000079, CodLingua, Session)
        lblWizardDoubleDateIntervalFine2.Text = _PageMethods.GetLocString(10000080, CodLingua, Session)
        rbWizardDoubleDateIntervalPrev.Text = _PageMethods.GetLocString(10000074, CodLingua, Session)
        rbWizardDoubleDateIntervalNext.Text = _PageMethods.GetLocString(10000075, CodLingua, Session)

        lblWizardValueIntervalInizio.Text = _PageMethods.GetLocString(10000079, CodLingua, Session)
        lblWizardValueIntervalFine.Text = _PageMethods.GetLocString(10000080, CodLingua, Session)
        rbWizardValueIntervalPrev.Text = _PageMethods.GetLocString(10000074, CodLingua, Session)
        rbWizardValueIntervalNext.Text = _PageMethods.GetLocString(10000075, CodLingua, Session)
    End Sub

    ''' <summary>
    ''' Registers the localized info and warning texts, plus a width for each warning, as hidden
    ''' fields that client script can read by name. It also sets the three report labels.
    ''' </summary>
    Private Sub InitUIMsg()
        Dim CodLingua As CodLingua = _PageMethods.GetLinguaUtente(Session)

        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardCardCodeInfo", _PageMethods.GetLocString(20000034, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardCardCodeWarn", _PageMethods.GetLocString(20000015, CodLingua, Session))
        ' GetLocStringWidth is converted to text because hidden fields carry only strings.
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardCardCodeWarnWidth", _PageMethods.GetLocStringWidth(20000015, CodLingua, Session).ToString)

        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardRaccolteFidInfo", _PageMethods.GetLocString(20000035, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardRaccolteFidWarn", _PageMethods.GetLocString(20000026, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardRaccolteFidWarnWidth", _PageMethods.GetLocStringWidth(20000026, CodLingua, Session).ToString)

        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardPuntiVenditaInfo", _PageMethods.GetLocString(20000036, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardPuntiVenditaWarn", _PageMethods.GetLocString(20000038, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardPuntiVenditaWarnWidth", _PageMethods.GetLocStringWidth(20000038, CodLingua, Session).ToString)

        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardDateIntervalInfo", _PageMethods.GetLocString(20000040, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardDateIntervalWarn", _PageMethods.GetLocString(20000039, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardDateIntervalWarnWidth", _PageMethods.GetLocStringWidth(20000039, CodLingua, Session).ToString)

        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardDoubleDateIntervalInfo", _PageMethods.GetLocString(20000037, CodLingua, Session))
        ' This step shares warning 20000039 with the single date-range step, so both show the same
        ' text.
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardDoubleDateIntervalWarn", _PageMethods.GetLocString(20000039, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardDoubleDateIntervalWarnWidth", _PageMethods.GetLocStringWidth(20000039, CodLingua, Session).ToString)

        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardValueIntervalInfo", _PageMethods.GetLocString(20000041, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardValueIntervalWarn", _PageMethods.GetLocString(20000042, CodLingua, Session))
        Page.ClientScript.RegisterHiddenField("hfMsg_RptWizardValueIntervalWarnWidth", _PageMethods.GetLocStringWidth(20000042, CodLingua, Session).ToString)

        lblRptEstrattoContoTesseraFid.Text = _PageMethods.GetLocString(10000076, CodLingua, Session)
        lblRptClientiCrescitaFlessione.Text = _PageMethods.GetLocString(10000077, CodLingua, Session)
        lblRptTessereAttivePeriodo.Text = _PageMethods.GetLocString(10000078, CodLingua, Session)
    End Sub

    ''' <summary>
    ''' Hidden fields registered through ClientScript are written out only for the current response,
    ''' so InitUIMsg must run on every request, postbacks included.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitUIMsg()

        ' Captions set by InitUI survive postbacks in view state, so they are set only once.
        If Not IsPostBack Then
            InitUI()
        End If
    End Sub


End Class
