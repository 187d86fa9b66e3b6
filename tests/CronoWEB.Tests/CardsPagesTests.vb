Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions

''' <summary>The cards list (LoyaltyTessere) and the card form (LoyaltyTessera) over HTTP; each test makes its own cards and removes them.</summary>
Public Class CardsPagesTests
    Implements IDisposable

    ''' <summary>
    ''' Name prefix of the page's controls inside the master page's content area, used for posted
    ''' event targets and hidden fields.
    ''' </summary>
    Private Const P As String = "ctl00$ContentPlaceHolder1$"
    ''' <summary>
    ''' Each test instance gets its own prefix for card codes and member names, so Dispose removes
    ''' exactly the rows it made by matching prefix%.
    ''' </summary>
    Private ReadOnly _Pfx As String = "T6" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly _Db As New TPSqlServer.MSSqlServer(DBParams)
    ''' <summary>
    ''' Card id to card code; its count numbers the codes, so the first card made is prefix0, the
    ''' next prefix1.
    ''' </summary>
    Private ReadOnly _Codes As New Dictionary(Of Integer, String)

    ''' <summary>A member of shop 3 named N/C + the prefix, born 15/03/1980.</summary>
    Private Function NewMember() As Integer
        Return _Db.ExecuteInsert("INSERT INTO ClienteFidelity (IDPV, Nome, Cognome, DataNascita) VALUES (3, @p0, @p1, '1980-03-15')", "N" & _Pfx, "C" & _Pfx)
    End Function

    Private Function NewCard(ByVal Stato As Integer, Optional ByVal Member As Integer = -1, Optional ByVal Cat As Integer = 1, Optional ByVal Circ As Integer = 1, Optional ByVal PV As Integer = 1) As Integer
        Dim code As String = _Pfx & _Codes.Count
        ' The member id is stored encrypted with the pass phrase, as the libraries read it back;
        ' Nothing for Member leaves the card without a member. Every card expires on 31/12/2028,
        ' which the card form test reads back.
        Dim id As Integer = _Db.ExecuteInsert("INSERT INTO TesseraFidelity (Codice, IDClienteFid, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato, DataScadenza) " &
                                              "VALUES (@p0, ENCRYPTBYPASSPHRASE('NvCronoFid2026', @p1), @p2, @p3, @p4, @p5, '2028-12-31')", code, If(Member = -1, Nothing, CObj(Member)), Cat, Circ, PV, Stato)
        _Codes(id) = code
        Return id
    End Function

    Private Function Saldo(ByVal IDTess As Integer, ByVal IDAcc As Integer, Optional ByVal Col As String = "SaldoManualeTotale") As Integer
        ' A card without a balance row for that accumulator reads as 0; Col is spliced into the
        ' SQL, so only column names go there.
        Return CInt(If(_Db.ExecuteScalar("SELECT " & Col & " FROM AccumulatoreFidelity_Saldo WHERE IDTessFid = @p0 AND IDAccumulatoreFid = @p1", IDTess, IDAcc), 0))
    End Function

    Private Shared Function Tx(ByVal Code As Integer, ParamArray Args() As Object) As String
        ' Italian text of the message code with Args filled in, for comparing with what Msg reads
        ' from the page.
        Return String.Format(LocText(Code, TPBase.Enumerati.CodLingua.Italiano), Args)
    End Function

    Private Shared Function Open(Optional ByVal User As String = "admin", Optional ByVal Pwd As String = "admin") As SiteClient
        Dim c = SiteClient.LoggedIn(User, Pwd)
        c.Get("Protected/LoyaltyTessere.aspx")
        Return c
    End Function

    Private Shared Function Msg(ByVal c As SiteClient) As String
        ' Inner text of the span whose id ends in lblDlgMsg; an empty string when the page has
        ' none.
        Return Regex.Match(c.Html, "id=""[^""]*lblDlgMsg"">(.*?)</span>", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>The IDTessFid of the master rows shown.</summary>
    Private Shared Function Keys(ByVal c As SiteClient) As List(Of Integer)
        ' Only master rows match: their ids are rgTessere_r plus the row index, while detail rows
        ' get an extra underscore and index; data-key holds the card's IDTessFid.
        Return Regex.Matches(c.Html, "rgTessere_r\d+"" class=""rgRow"" data-key=""(\d+)""").Cast(Of Match).Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    Private Shared Sub GridEvent(ByVal c As SiteClient, ByVal Arg As String)
        ' Posts back as __doPostBack would for the grid, with arguments such as Page:1 or
        ' Expand:<card id>.
        c.Post("__EVENTTARGET", P & "rgTessere", "__EVENTARGUMENT", Arg)
    End Sub

    <Fact>
    Public Sub ListPagesAndShowsARestrictedUserOnlyTheCardsOfTheirShops()
        Dim c = Open()
        Dim p1 = Keys(c)
        ' The first page shows 20 rows, so the list pages by 20 and needs at least 20 cards in the
        ' data.
        Assert.Equal(20, p1.Count)
        GridEvent(c, "Page:1")
        Assert.NotEmpty(Keys(c))
        ' The second page is not empty and shares no card with the first.
        Assert.Empty(Keys(c).Intersect(p1))
        ' Applying the filter brings the list back to the first page, shown in bold in the pager.
        c.Click("rbFilterApplica")
        Assert.Equal(p1, Keys(c))
        Assert.Contains("<b>1</b>", c.Html)

        Dim s = Open("shopuser", "shop")
        ' The restricted user sees the cards of shops 1 and 2 only, at most one page of 20.
        Dim own As Integer = CInt(_Db.ExecuteScalar("SELECT COUNT(*) FROM TesseraFidelity WHERE IDPV IN (1, 2)"))
        Assert.Equal(Math.Min(20, own), Keys(s).Count)
        ' The shop cell of each row starts with PV0 and a digit; there must be one per row, each
        ' PV01 or PV02.
        Dim shops = Regex.Matches(s.Html, "<td>(PV0\d) - ").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(Keys(s).Count, shops.Count)
        Assert.All(shops, Sub(x) Assert.Contains(x, {"PV01", "PV02"}))
    End Sub

    <Fact>
    Public Sub FiltersNarrowTheList()
        ' a has a member, category 2, circuit 2 and shop 3; b has no member and the defaults 1.
        Dim a = NewCard(1, NewMember(), 2, 2, 3), b = NewCard(1)
        Dim c = Open()
        ' Each check posts every filter field empty, followed by the field values it names.
        Dim none = {"txtFilterCodTessera", "", "txtFilterNome", "", "txtFilterCognome", "", "ddlFilterCategoriaFid", "", "ddlFilterCircuitoFid", "", "ddlFilterPuntiVendita", ""}
        Dim check = Sub(expected As Integer(), values As String())
                        c.Click("rbFilterApplica", none.Concat(values).ToArray())
                        Assert.Equal(expected.OrderBy(Function(i) i), Keys(c).OrderBy(Function(i) i))
                    End Sub
        check({a}, {"txtFilterCodTessera", _Codes(a)})
        ' A trailing * acts as a wildcard, so prefix* finds both cards.
        check({a, b}, {"txtFilterCodTessera", _Pfx & "*"})
        ' The bare prefix finds a, whose member is named N plus the prefix, so the name filter
        ' matches inside the name and not only at its start.
        check({a}, {"txtFilterNome", _Pfx})
        check({a}, {"txtFilterCognome", "C" & _Pfx})
        check({a}, {"txtFilterCodTessera", _Pfx & "*", "ddlFilterCategoriaFid", "2"})
        check({a}, {"txtFilterCodTessera", _Pfx & "*", "ddlFilterCircuitoFid", "2"})
        ' Shop 1 leaves out a, which belongs to shop 3.
        check({b}, {"txtFilterCodTessera", _Pfx & "*", "ddlFilterPuntiVendita", "1"})
    End Sub

    <Fact>
    Public Sub ExpandingACardShowsItsBalancesPerAccumulator()
        Dim a = NewCard(1)
        ' Accumulator 3 gets internal 411, manual 7, used 100; accumulator 5 gets only 86
        ' internal.
        _Db.ExecuteNonQuery("INSERT INTO AccumulatoreFidelity_Saldo (IDTessFid, IDAccumulatoreFid, SaldoInternoTotale, SaldoManualeTotale, SaldoUtilizzatiTotale) VALUES (@p0, 3, 411, 7, 100), (@p0, 5, 86, 0, 0)", a)
        Dim c = Open()
        c.Click("rbFilterApplica", "txtFilterCodTessera", _Codes(a))
        ' Expands the card's detail table, keyed by its IDTessFid as held in data-key.
        GridEvent(c, "Expand:" & a)
        Dim detail = Regex.Match(c.Html, "rgDetailTable.*?</table>", RegexOptions.Singleline).Value
        ' Texts of the right-aligned cells in the detail row whose cell holds the accumulator's
        ' name.
        Dim nums = Function(acc As String) Regex.Matches(Regex.Match(detail, "<td>" & acc & "</td>.*?</tr>", RegexOptions.Singleline).Value, "align=""right"">([^<]*)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value)
        ' Last figure is 411 + 7 - 100 = 318 for accumulator 3, and 86 for the one with only
        ' internal points.
        Assert.Equal({"411", "7", "0", "0", "100", "318"}, nums("Punti 2026"))
        Assert.Equal({"86", "0", "0", "0", "0", "86"}, nums("Punti Natale"))
    End Sub

    <Fact>
    Public Sub ExcelExportHoldsTheFilteredCards()
        Dim a = NewCard(1, NewMember()), b = NewCard(1)
        Dim c = Open()
        c.Click("rbFilterApplica", "txtFilterCodTessera", _Pfx & "*")
        ' Toolbar item 5 of tbMain exports to Excel; the response body is the workbook itself.
        c.Post("__EVENTTARGET", P & "tbMain", "__EVENTARGUMENT", "5")
        Assert.Equal("application/vnd.openxmlformats-officedocument.spreadsheetml.sheet", c.ContentType)
        Using z As New ZipArchive(New MemoryStream(c.Body)), r As New StreamReader(z.GetEntry("xl/worksheets/sheet1.xml").Open())
            ' Each sheet row becomes its cell texts with every tag turned into a bar, so cells
            ' read as |text|.
            Dim rows = Regex.Matches(r.ReadToEnd(), "<x:row>(.*?)</x:row>").Cast(Of Match).Select(Function(m) Regex.Replace(m.Groups(1).Value, "<[^>]*>", "|")).ToList()
            ' Header row plus the two cards made with this test's prefix.
            Assert.Equal(3, rows.Count)
            Assert.Contains("|" & Tx(10000004) & "|", rows(0))
            ' The row of a carries its code, the member's surname and name, and the birth date as
            ' dd/MM/yyyy.
            Assert.Matches("\|" & _Codes(a) & "\|.*\|C" & _Pfx & "\|.*\|N" & _Pfx & "\|.*\|15/03/1980\|", rows(1))
            Assert.Contains("|" & _Codes(b) & "|", rows(2))
        End Using
    End Sub

    <Fact>
    Public Sub ReplacementMovesMemberAndBalancesOrShowsWhyNot()
        Dim m = NewMember()
        ' blocked belongs to the same member but has state 2.
        Dim old = NewCard(1, m), nw = NewCard(1), blocked = NewCard(2, m)
        _Db.ExecuteNonQuery("INSERT INTO AccumulatoreFidelity_Saldo (IDTessFid, IDAccumulatoreFid, SaldoManualeTotale) VALUES (@p0, 3, 55)", old)
        Dim c = Open()
        ' Replacing old with nw: message 20000005 with both codes, operation 1 in the hidden
        ' field, the member and the 55 manual points of accumulator 3 moved to nw.
        c.Click("rbReplaceConfirm", "txtOldCardCode", _Codes(old), "txtNewCardCode", _Codes(nw))
        Assert.Equal(Tx(20000005, _Codes(old), _Codes(nw)), Msg(c))
        Assert.Equal("1", c.Fields(P & "hfCodOperazione"))
        Using t As New TPFidelity.TessereFid(DBParams, "NvCronoFid2026")
            Assert.Equal(m, t.GetItemIDClienteFid(_Codes(nw)))
        End Using
        Assert.Equal(55, Saldo(nw, 3))

        ' An unknown old code gives 20000010 with that code; the card with state 2 gives 20000009.
        c.Click("rbReplaceConfirm", "txtOldCardCode", _Pfx & "X", "txtNewCardCode", _Codes(nw))
        Assert.Equal(Tx(20000010, _Pfx & "X"), Msg(c))
        c.Click("rbReplaceConfirm", "txtOldCardCode", _Codes(blocked), "txtNewCardCode", _Codes(nw))
        Assert.Equal(Tx(20000009), Msg(c))
    End Sub

    <Fact>
    Public Sub ManualPointsFillAccumulatorsAndAssignOrShowWhyNot()
        ' act has state 1 and 10 manual points on accumulator 3; inactive has state 0.
        Dim act = NewCard(1), inactive = NewCard(0)
        _Db.ExecuteNonQuery("INSERT INTO AccumulatoreFidelity_Saldo (IDTessFid, IDAccumulatoreFid, SaldoManualeTotale) VALUES (@p0, 3, 10)", act)
        Dim c = Open()
        ' Choosing collection 2 posts back and refills the accumulator list, which must be enabled
        ' and hold 4 then 3.
        c.Click("ddlManualPointsRaccolte", "ddlManualPointsRaccolte", "2")
        Dim acc = Regex.Match(c.Html, "<select name=""[^""]*ddlManualPointsAccumulatori""[^>]*>(.*?)</select>", RegexOptions.Singleline)
        ' Only the opening select tag is searched for disabled.
        Assert.DoesNotContain("disabled", acc.Value.Substring(0, acc.Groups(1).Index - acc.Index))
        Assert.Equal({"4", "3"}, Regex.Matches(acc.Groups(1).Value, "value=""(\d+)""").Cast(Of Match).Select(Function(x) x.Groups(1).Value))

        ' Assigns 25 points in shop 1 to the given code on the given accumulator.
        Dim confirm = Sub(code As String, accumulator As String) c.Click("rbManualPointConfirm", "txtManualPointsCardCode", code, "numManualPointsPunti", "25", "ddlManualPointsAccumulatori", accumulator, "ddlManualPointsPuntiVendita", "1")
        confirm(_Codes(act), "3")
        Assert.Equal(Tx(20000017), Msg(c))
        Assert.Equal("2", c.Fields(P & "hfCodOperazione"))
        ' 10 + 25 = 35 on accumulator 3, with message 20000017 and operation 2 in the hidden
        ' field.
        Assert.Equal(35, Saldo(act, 3))
        ' An empty code gives 20000015, an unknown one 20000010, the card with state 0 gives
        ' 20000016.
        confirm("", "3")
        Assert.Equal(Tx(20000015), Msg(c))
        confirm(_Pfx & "X", "3")
        Assert.Equal(Tx(20000010, _Pfx & "X"), Msg(c))
        confirm(_Codes(inactive), "3")
        Assert.Equal(Tx(20000016), Msg(c))
        ' Accumulator 1 of collection 1 is refused with 20000019 and nothing is stored for it.
        c.Click("ddlManualPointsRaccolte", "ddlManualPointsRaccolte", "1")
        confirm(_Codes(act), "1")
        Assert.Equal(Tx(20000019), Msg(c))
        Assert.Equal(0, Saldo(act, 1))
    End Sub

    ''' <summary>The shop combo is enabled with CodGruppoPV off (the sample data); the setting is read once into Application state, so its other branch is not reachable over HTTP.</summary>
    <Fact>
    Public Sub CardFormShowsAndSavesTheCard()
        Dim m = NewMember()
        ' The member's name gets " <Sud>", so the page header must show it HTML-encoded.
        _Db.ExecuteNonQuery("UPDATE ClienteFidelity SET Nome = CONCAT(Nome, ' <Sud>') WHERE IDClienteFid = @p0", m)
        Dim id = NewCard(1, m)
        Dim c = SiteClient.LoggedIn("admin", "admin")
        c.Get($"Protected/LoyaltyTessera.aspx?ID={id}&IDUtente=1&Language=1")
        Assert.Contains($"{_Codes(id)} (Attiva)<br/>N{_Pfx} &lt;Sud&gt; C{_Pfx}", c.Html)
        ' Fields on this page carry no content-area prefix; shop, state, category, circuit and
        ' expiry are as NewCard stored them, the date as yyyy-MM-dd.
        Assert.Equal({"1", "1", "1", "1", "2028-12-31"}, {"ddlPuntiVendita", "ddlStato", "ddlCategoria", "ddlCircuito", "rdpScadenza"}.Select(Function(f) c.Fields(f)))
        Assert.DoesNotMatch("<select name=""ddlPuntiVendita""[^>]*disabled", c.Html)

        ' Saves with every value changed; the row must then hold 2 in each column and 30/06/2030.
        c.Click("rbSave", "ddlPuntiVendita", "2", "ddlStato", "2", "ddlCategoria", "2", "ddlCircuito", "2", "rdpScadenza", "2030-06-30")
        Assert.Equal(Tx(20000004), Msg(c))
        Dim r = _Db.GetDataTable("SELECT IDPV, Stato, IDCategoriaTessFid, IDCircuitoTessFid, DataScadenza FROM TesseraFidelity WHERE IDTessFid = @p0", id).Rows(0)
        Assert.Equal({2, 2, 2, 2}, {r(0), r(1), r(2), r(3)}.Select(Function(v) CInt(v)))
        Assert.Equal(New Date(2030, 6, 30), CDate(r(4)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Balances and movements go first because they point at the cards; then the cards, then
        ' the members with this test's surname.
        For Each t In {"AccumulatoreFidelity_Saldo", "MovimentoFid"}
            _Db.ExecuteNonQuery("DELETE x FROM " & t & " x JOIN TesseraFidelity t ON t.IDTessFid = x.IDTessFid WHERE t.Codice LIKE @p0", _Pfx & "%")
        Next
        _Db.ExecuteNonQuery("DELETE FROM TesseraFidelity WHERE Codice LIKE @p0", _Pfx & "%")
        _Db.ExecuteNonQuery("DELETE FROM ClienteFidelity WHERE Cognome = @p0", "C" & _Pfx)
        _Db.Dispose()
    End Sub
End Class
