Imports System.Diagnostics
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>The flow log (LogFlussi) and the three PDF reports (Reports) over HTTP; the report tests make their own members, cards and movements and remove them.</summary>
Public Class LogAndReportsPagesTests
    Implements IDisposable

    ''' <summary>
    ''' Prefix of the full posted names of the page's controls, added wherever a postback target or
    ''' a grid selection field must be named exactly.
    ''' </summary>
    Private Const P As String = "ctl00$ContentPlaceHolder1$"
    ''' <summary>
    ''' "T7" plus eight hex digits of a new GUID, so each test instance has its own prefix; card
    ''' codes and member names are built from it, and the report regexes then match only this test's
    ''' rows.
    ''' </summary>
    Private ReadOnly _Pfx As String = "T7" & Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>
    ''' Used to compute the expected log IDs and to seed and remove the report data; it is disposed
    ''' at the end of Dispose.
    ''' </summary>
    Private ReadOnly _Db As New TPSqlServer.MSSqlServer(DBParams)
    ''' <summary>
    ''' IDs of the cards made, in creation order; Mov always writes to the last one, and Dispose
    ''' deletes each card's movements before the card.
    ''' </summary>
    Private ReadOnly _Cards As New List(Of Integer)
    Private ReadOnly _Members As New List(Of Integer)

    ''' <summary>
    ''' One rendered log row: its data key, the flow type read from a hidden cell, and whether the
    ''' row is styled red and carries the alert icon.
    ''' </summary>
    Private Structure LogRow
        Public ID, Tipo As Integer
        Public Red, Icon As Boolean
    End Structure

    ''' <summary>
    ''' Each tr with a data-key becomes a row; Tipo is the second hidden numeric cell (match index
    ''' 1), so a row whose hidden cells hold 12 and 3 gets Tipo 3, and a row with fewer than two
    ''' such cells makes the indexer throw.
    ''' </summary>
    Private Shared Function Rows(ByVal c As SiteClient) As List(Of LogRow)
        Return Regex.Matches(c.Html, "<tr[^>]*data-key=""(\d+)""[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match).Select(
            Function(m) New LogRow With {.ID = CInt(m.Groups(1).Value), .Tipo = CInt(Regex.Matches(m.Groups(2).Value, "display:none;"">(\d+)<")(1).Groups(1).Value),
                                         .Red = m.Value.Contains("color:Red"), .Icon = m.Value.Contains("Alert24.png")}).ToList()
    End Function

    ''' <summary>The rows of every page, walking the pager from the current (first) page.</summary>
    Private Shared Function AllRows(ByVal c As SiteClient) As List(Of LogRow)
        ' Expects the client to be on the first page, whose rows are taken as they are.
        Dim r = Rows(c)
        Dim n As Integer = 1
        ' Pager arguments are zero-based, so page 0 is already read and each round posts the next
        ' index; with three pages it reads pages 0, 1 and 2 and stops when no 'Page:3' link is
        ' found.
        While c.Html.Contains("'Page:" & n & "'")
            c.Post("__EVENTTARGET", P & "gridLogs", "__EVENTARGUMENT", "Page:" & n)
            r.AddRange(Rows(c))
            n += 1
        End While
        Return r
    End Function

    Private Function Expected(ByVal Where As String) As List(Of Integer)
        ' IDs from viewLogFlussi that meet the condition, in ascending order, to compare with the
        ' sorted grid IDs; Where is pasted into the SQL text as it stands.
        Return _Db.GetDataTable("SELECT IDLogFlusso FROM viewLogFlussi WHERE " & Where & " ORDER BY 1").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToList()
    End Function

    ''' <summary>
    ''' A fresh admin login per call, so no test inherits another's filters or pager position.
    ''' </summary>
    Private Shared Function Open(ByVal Page As String) As SiteClient
        Dim c = SiteClient.LoggedIn("admin", "admin")
        c.Get("Protected/" & Page & ".aspx")
        Return c
    End Function

    ''' <summary>
    ''' All four filter fields are posted together with Apply as the event target; an empty value
    ''' leaves that filter unset.
    ''' </summary>
    Private Shared Sub Filter(ByVal c As SiteClient, ByVal PV As String, ByVal Tipo As String, ByVal Dal As String, ByVal Al As String)
        c.Post("ddlFilterPuntiVendita", PV, "ddlFilterLogTipo", Tipo, "dtFilterDataInizio", Dal, "dtFilterDataFine", Al, "__EVENTTARGET", P & "btnFilterApply")
    End Sub

    <Fact>
    Public Sub FlowLogFirstListsOnlyErrorsInRedWithTheIconOverPages()
        Dim c = Open("LogFlussi")
        ' The first page holds 20 rows, so the data must contain at least 20 error entries.
        Assert.Equal(20, Rows(c).Count)
        Dim all = AllRows(c)
        ' Without a filter the log shows exactly the error types 1 to 5, each in red with the
        ' icon.
        Assert.Equal(Expected("CodTipo IN (1,2,3,4,5)"), all.Select(Function(r) r.ID).OrderBy(Function(i) i))
        Assert.All(all, Sub(r) Assert.True(r.Red AndAlso r.Icon))
        ' A filter applied from the last page shows its first page, and so does the pager.
        Filter(c, "", "1", "", "")
        ' After AllRows the client is on the last page; the bold 1 in the pager shows the filter
        ' went back to the first page.
        Assert.Contains("<b>1</b>", c.Html)
        Filter(c, "", "2", "", "")
        Assert.NotEmpty(Rows(c))
        Assert.All(Rows(c), Sub(r) Assert.False(r.Red OrElse r.Icon))
    End Sub

    ''' <summary>
    ''' Type 1 means errors (CodTipo up to 5) and type 2 means CodTipo 6 or 7. The end date is
    ''' inclusive, hence the less-than on the following day. With no type chosen, errors are listed
    ''' whatever their date: SQL evaluates AND before OR. An all-empty filter lists every row,
    ''' unlike the page's first view.
    ''' </summary>
    <Theory>
    <InlineData("2", "", "", "", "IDPV = 2")>
    <InlineData("", "1", "", "", "CodTipo <= 5")>
    <InlineData("", "2", "", "", "CodTipo IN (6,7)")>
    <InlineData("", "", "2025-11-01", "2025-12-06", "CodTipo <= 5 OR Data >= '2025-11-01' AND Data < '2025-12-07'")>
    <InlineData("", "", "", "", "TRUE")>
    Public Sub FlowLogFilters(ByVal PV As String, ByVal Tipo As String, ByVal Dal As String, ByVal Al As String, ByVal Where As String)
        Dim c = Open("LogFlussi")
        Filter(c, PV, Tipo, Dal, Al)
        Assert.Equal(Expected(Where), AllRows(c).Select(Function(r) r.ID).OrderBy(Function(i) i))
    End Sub

    Private Function Member() As Integer
        ' Member of shop 1 named "N" and "C" plus the prefix; the reports print it as surname then
        ' name.
        _Members.Add(_Db.ExecuteInsert("INSERT INTO ClienteFidelity (IDPV, Nome, Cognome) VALUES (1, @p0, @p1)", "N" & _Pfx, "C" & _Pfx))
        Return _Members.Last
    End Function

    ''' <summary>A new active card of the shop (and member, when given); returns its code.</summary>
    Private Function Card(ByVal PV As Integer, Optional ByVal IDMember As Object = Nothing) As String
        ' The code is the prefix followed by the number of cards made before this one, so a test's
        ' codes are prefix0, prefix1, and so on.
        Dim code As String = _Pfx & _Cards.Count
        ' The member ID is stored encrypted with a passphrase, category and circuit 1, and Stato 1
        ' for an active card.
        _Cards.Add(_Db.ExecuteInsert("INSERT INTO TesseraFidelity (Codice, IDClienteFid, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato) VALUES (@p0, ENCRYPTBYPASSPHRASE('NvCronoFid2026', @p1), 1, 1, @p2, 1)", code, IDMember, PV))
        Return code
    End Function

    ''' <summary>A movement of the last card made: a purchase (type 1) of Importo, or manual points (type 2).</summary>
    Private Sub Mov(ByVal IDAcc As Integer, ByVal PV As Integer, ByVal Data As String, ByVal Importo As Decimal, Optional ByVal Tipo As Integer = 1, Optional ByVal Punti As Integer = 0, Optional ByVal Nota As String = Nothing)
        ' A purchase stores the floor of its amount as points, e.g. 123.45 gives 123, which the
        ' statement test expects; any other type stores Punti as given.
        _Db.ExecuteNonQuery("INSERT INTO MovimentoFid (IDTessFid, IDAccumulatoreFid, IDPV, Data, CodTipoMov, Importo, Punti, Nota) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                            _Cards.Last, IDAcc, PV, Data, Tipo, Importo, If(Tipo = 1, CInt(Math.Floor(Importo)), Punti), Nota)
    End Sub

    ''' <summary>Posts the wizard's last Next and returns the text of the PDF the page opens.</summary>
    Private Shared Function Report(ByVal Rpt As String, ByVal NextButton As String, ParamArray Values() As String) As String
        Dim c = Open("Reports")
        ' One post carries the wizard's values, HiddenField1 naming the report and the last Next
        ' button as the event target.
        c.Post(Values.Concat({"HiddenField1", Rpt, "__EVENTTARGET", P & NextButton}).ToArray())
        ' The result page opens the generated PDF with window.open; its relative URL is taken from
        ' that script.
        Dim url = Regex.Match(c.Html, "window\.open\('([^']*RptFiles/RPT\w+\.pdf)'\)").Groups(1).Value
        Assert.NotEmpty(url)
        c.Get(url)
        Dim f = Path.GetTempFileName()
        File.WriteAllBytes(f, c.Body)
        ' pdftotext with -layout keeps each table row on one line, which the " +" column regexes
        ' rely on; "-" sends the text to standard output.
        Using pr = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & f & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' The output is read to the end before WaitForExit, so the tool cannot block on a full
            ' pipe.
            Dim text = pr.StandardOutput.ReadToEnd()
            pr.WaitForExit()
            File.Delete(f)
            Return text
        End Using
    End Function

    <Fact>
    Public Sub CardStatementListsTheCardsMovementsInTheCollection()
        ' The first two movements use accumulators 3 and 4 and the third uses accumulator 1; the
        ' statement for collection "2" must list the first two (as Punti 2026 and Bonus 2026) and
        ' leave out the 98.76 purchase.
        Dim code = Card(1, Member())
        Mov(3, 1, "2026-03-10 12:00", 123.45D)
        Mov(4, 2, "2026-04-11 09:30", 0, 2, 77, "Nota " & _Pfx)
        Mov(1, 1, "2025-05-05 10:00", 98.76D)
        Dim pdf = Report("RptEstrattoContoTesseraFid", "rbWizardRaccolteFidNext", "txtWizardCardCode", code, P & "rgWizardRaccolteFid$sel", "2")
        Assert.Contains("Estratto conto tessera " & code, pdf)
        ' Dates are printed day first, shop 1 as PV01, and the 123.45 purchase earns 123 points.
        Assert.Matches("10/03/2026 12:00 +PV01 +Punti 2026 +Spesa +123\.45 +123", pdf)
        Assert.Matches("11/04/2026 09:30 +PV02 +Bonus 2026 +Punti manuali +0\.00 +77 +Nota " & _Pfx, pdf)
        Assert.DoesNotContain("98.76", pdf)
    End Sub

    <Fact>
    Public Sub ActiveCardsListsTheCardsWhoseSpendInThePeriodAndShopsIsInTheRange()
        ' In shop 4 only the first two spends fall in the period, so the card counts 2 movements
        ' totalling 150.00, inside 100 to 500, with its first and last times shown; the 400 falls
        ' after the period.
        Dim inRange = Card(4, Member())
        Mov(3, 4, "2031-03-05 10:00", 100D)
        Mov(3, 4, "2031-03-31 23:00", 50D)
        Mov(3, 4, "2031-04-01 08:00", 400D)
        ' This card's 900 exceeds the upper bound, and the next card belongs to shop 3, which is
        ' not selected.
        Dim above = Card(4)
        Mov(3, 4, "2031-03-10 10:00", 900D)
        Dim otherShop = Card(3)
        Mov(3, 3, "2031-03-10 10:00", 200D)
        Dim pdf = Report("RptTessereAttivePeriodo", "rbWizardValueIntervalNext", P & "rgWizardPuntiVendita$sel", "4",
                         "rdpWizardDateIntervalInizio", "2031-03-01", "rdpWizardDateIntervalFine", "2031-03-31",
                         "rntbWizardValueIntervalInizio", "100", "rntbWizardValueIntervalFine", "500")
        Assert.Matches(inRange & " +C" & _Pfx & " N" & _Pfx & " +PV04 +2 +150\.00 +05/03/2031 10:00 +31/03/2031 23:00", pdf)
        Assert.DoesNotContain(above, pdf)
        Assert.DoesNotContain(otherShop, pdf)
    End Sub

    <Fact>
    Public Sub GrowthAndDeclineShowsEachMembersTwoTotalsAndTheDifference()
        ' For "up", January gives 80 and February 100.5 + 30 = 130.50, a difference of +50.50; the
        ' 1000 in shop 3 is ignored because only shop 2 is chosen. "down" spends 60 in January and
        ' nothing in February, giving 0.00 and -60.00.
        Dim up = Member(), down = Member()
        Card(2, up)
        Mov(3, 2, "2032-01-10 10:00", 80D)
        Mov(3, 2, "2032-02-10 10:00", 100.5D)
        ' This is the last day of the second period, so the end date counts as included.
        Mov(3, 2, "2032-02-29 18:00", 30D)
        Mov(3, 3, "2032-02-11 10:00", 1000D)
        Card(2, down)
        Mov(3, 2, "2032-01-20 10:00", 60D)
        Dim pdf = Report("RptClientiCrescitaFlessione", "rbWizardDoubleDateIntervalNext", P & "rgWizardPuntiVendita$sel", "2",
                         "rdpWizardDoubleDateIntervalInizio1", "2032-01-01", "rdpWizardDoubleDateIntervalFine1", "2032-01-31",
                         "rdpWizardDoubleDateIntervalInizio2", "2032-02-01", "rdpWizardDoubleDateIntervalFine2", "2032-02-29")
        ' Members are printed as CF followed by their ID in six digits, e.g. ID 42 gives CF000042.
        Assert.Matches("CF" & up.ToString("000000") & " +C" & _Pfx & " N" & _Pfx & " +80\.00 +130\.50 +\+50\.50", pdf)
        Assert.Matches("CF" & down.ToString("000000") & " +C" & _Pfx & " N" & _Pfx & " +60\.00 +0\.00 +-60\.00", pdf)
    End Sub

    ''' <summary>
    ''' Movements point at cards through IDTessFid, so each card's movements go first, then the
    ''' card; members are removed after all cards.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each id In _Cards
            _Db.ExecuteNonQuery("DELETE FROM MovimentoFid WHERE IDTessFid = @p0", id)
            _Db.ExecuteNonQuery("DELETE FROM TesseraFidelity WHERE IDTessFid = @p0", id)
        Next
        For Each id In _Members
            _Db.ExecuteNonQuery("DELETE FROM ClienteFidelity WHERE IDClienteFid = @p0", id)
        Next
        _Db.Dispose()
    End Sub
End Class
