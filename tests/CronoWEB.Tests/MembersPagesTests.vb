Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports TPBase.Enumerati

''' <summary>The members list and the member form through the pages; every test makes its own members (surname _Tag…) and cards and removes them.</summary>
Public Class MembersPagesTests
    Implements IDisposable

    ''' <summary>
    ''' Encrypts member IDs when cards are seeded and decrypts them in Owner, so both must use the
    ''' same value.
    ''' </summary>
    Private Const Pass As String = "NvCronoFid2026"
    ''' <summary>
    ''' "M" plus nine hex digits of a new GUID: the surname of every member and the start of every
    ''' card code this instance makes, which is how filters isolate its rows and Dispose finds them.
    ''' </summary>
    Private ReadOnly _Tag As String = "M" & Guid.NewGuid().ToString("N").Substring(0, 9)
    Private ReadOnly _Db As New TPSqlServer.MSSqlServer(DBParams)
    ''' <summary>
    ''' Card counter; it is raised before use, so the first code is _Tag1.
    ''' </summary>
    Private _N As Integer

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Consents hang off members, so they are deleted first, found through the members'
        ' surname.
        _Db.ExecuteNonQuery("DELETE k FROM ClienteFidConsenso k JOIN ClienteFidelity c ON c.IDClienteFid = k.IDClienteFid WHERE c.Cognome = @p0", _Tag)
        _Db.ExecuteNonQuery("DELETE FROM ClienteFidelity WHERE Cognome = @p0", _Tag)
        ' Cards are found by code prefix, so cards left free or relinked by a test are removed
        ' too.
        _Db.ExecuteNonQuery("DELETE FROM TesseraFidelity WHERE Codice LIKE @p0", _Tag & "%")
        _Db.Dispose()
    End Sub

    Private Function Member(ByVal Nome As String, Optional ByVal Tel As String = Nothing, Optional ByVal EMail As String = Nothing) As Integer
        Return _Db.ExecuteInsert("INSERT INTO ClienteFidelity (IDPV, Nome, Cognome, TelMobile, IndirizzoEMail) VALUES (1, @p0, @p1, @p2, @p3)", Nome, _Tag, Tel, EMail)
    End Function

    ''' <summary>A new active card (free when IDCliente is -1); returns its code.</summary>
    Private Function Card(ByVal IDCliente As Integer, Optional ByVal Cat As Integer = 1, Optional ByVal Circ As Integer = 1, Optional ByVal IDPV As Integer = 1) As String
        _N += 1
        _Db.ExecuteNonQuery("INSERT INTO TesseraFidelity (Codice, IDClienteFid, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato) VALUES (@p0, ENCRYPTBYPASSPHRASE(@p1, @p2), @p3, @p4, @p5, 1)",
                            _Tag & _N, Pass, If(IDCliente = -1, Nothing, CObj(IDCliente)), Cat, Circ, IDPV)
        Return _Tag & _N
    End Function

    ''' <summary>The member of an existing card, -1 when free.</summary>
    Private Function Owner(ByVal Code As String) As Integer
        ' Decrypts the stored member ID; COALESCE turns the null of a free card into -1.
        Return CInt(_Db.ExecuteScalar("SELECT COALESCE(CAST(DECRYPTBYPASSPHRASE(@p0, IDClienteFid) AS SIGNED), -1) FROM TesseraFidelity WHERE Codice = @p1", Pass, Code))
    End Function

    Private Shared Function Keys(ByVal c As SiteClient, ByVal Grid As String) As List(Of String)
        ' IDs of a grid's rows, relying on the row id, the class rgRow and data-key appearing in
        ' that order.
        Return Regex.Matches(c.Html, Grid & "_r\d+"" class=""rgRow"" data-key=""([^""]*)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ''' <summary>The posted name of a control that has no field of its own (grid, toolbar), from its postback calls.</summary>
    Private Shared Function Target(ByVal c As SiteClient, ByVal Id As String) As String
        ' The quote may be written plainly or as &#39;; the capture is the whole posted name
        ' ending in Id, so 'ctl00$X$rgClienti' yields ctl00$X$rgClienti.
        Return Regex.Match(c.Html, "__doPostBack\((?:'|&#39;)([^'&]*?" & Id & ")(?:'|&#39;)").Groups(1).Value
    End Function

    Private Shared Function List(ByVal User As String, ByVal Pwd As String) As SiteClient
        Dim c = SiteClient.LoggedIn(User, Pwd)
        c.Get("Protected/LoyaltyClienti.aspx")
        Return c
    End Function

    Private Shared Function Filter(ByVal c As SiteClient, ParamArray Values() As String) As List(Of String)
        ' Every filter field goes out blank, followed by the given name and value pairs; the IDs
        ' listed afterwards are returned.
        c.Click("rbFilterApplica", {"txtFilterCardCode", "", "txtFilterNome", "", "txtFilterCognome", "", "ddlFilterPuntiVendita", "", "ddlFilterCategoriaFid", "",
                                    "ddlFilterCircuitoFid", "", "txtFilterNumTel", "", "txtFilterEMail", ""}.Concat(Values).ToArray())
        Return Keys(c, "rgClienti")
    End Function

    Private Function Form(ByVal User As String, ByVal Pwd As String, ByVal ID As Integer) As SiteClient
        Dim c = SiteClient.LoggedIn(User, Pwd)
        ' IDUtente and Language are 1 for admin and 2 otherwise, the same query the list page
        ' writes for shopuser; ID -1 opens an empty form for a new member.
        c.Get($"Protected/LoyaltyCliente.aspx?ID={ID}&IDUtente={If(User = "admin", 1, 2)}&Language={If(User = "admin", 1, 2)}")
        Return c
    End Function

    <Fact>
    Public Sub ListPagesAndRestrictedUserSeesOnlyTheirShops()
        ' Page p of the expected grid: 20 IDs by ascending ID, skipping p * 20, so page 1 starts
        ' at the 21st row.
        Dim ids = Function(w As String, p As Integer) _Db.GetDataTable("SELECT IDClienteFid FROM viewClienteFidelity" & w & " ORDER BY IDClienteFid LIMIT 20 OFFSET " & p * 20).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).ToList()
        Dim c = List("admin", "admin")
        Assert.Equal(ids("", 0), Keys(c, "rgClienti"))
        ' Page arguments are zero-based, so this shows the second page.
        c.Post("__EVENTTARGET", Target(c, "rgClienti"), "__EVENTARGUMENT", "Page:1")
        Assert.Equal(ids("", 1), Keys(c, "rgClienti"))
        ' Applying the empty filter brings back the first page, marked by the bold 1 in the pager.
        Assert.Equal(ids("", 0), Filter(c))
        Assert.Contains("<b>1</b>", c.Html)
        Dim seen = Keys(List("shopuser", "shop"), "rgClienti")
        Assert.NotEmpty(seen)
        ' The restricted user sees only members of shops 1 and 2.
        Assert.Equal(ids(" WHERE IDPV IN (1,2)", 0), seen)
    End Sub

    <Fact>
    Public Sub FiltersNarrowTheList()
        ' "98" plus five digits from the tag's hash, e.g. a remainder of 4213 gives 9804213; it is
        ' stored after "333 ", so the phone filter must match part of the number.
        Dim tel = "98" & (Math.Abs(_Tag.GetHashCode()) Mod 100000).ToString("00000")
        Dim a = Member("Na" & _Tag, "333 " & tel, _Tag & "a@example.com"), b = Member("Nb" & _Tag)
        ' a's card has category 2, circuit 2 and shop 3, b's card the defaults of 1, so each of
        ' those dropdowns leaves only a, even though both members belong to shop 1.
        Dim ca = Card(a, 2, 2, 3), cb = Card(b)
        Dim c = List("admin", "admin")
        Dim onlyA = {a.ToString}.ToList, both = {a.ToString, b.ToString}.ToList
        Assert.Equal(onlyA, Filter(c, "txtFilterCardCode", ca))
        ' A trailing * in the card code filter matches every code with that start.
        Assert.Equal(both, Filter(c, "txtFilterCardCode", _Tag & "*"))
        Assert.Equal(onlyA, Filter(c, "txtFilterNome", "Na" & _Tag))
        Assert.Equal(both, Filter(c, "txtFilterCognome", _Tag))
        Assert.Equal(onlyA, Filter(c, "txtFilterCognome", _Tag, "ddlFilterCategoriaFid", "2"))
        Assert.Equal(onlyA, Filter(c, "txtFilterCognome", _Tag, "ddlFilterCircuitoFid", "2"))
        Assert.Equal(onlyA, Filter(c, "txtFilterCognome", _Tag, "ddlFilterPuntiVendita", "3"))
        Assert.Equal(onlyA, Filter(c, "txtFilterNumTel", tel))
        Assert.Equal(onlyA, Filter(c, "txtFilterEMail", _Tag & "a@"))
        ' Contradictory filters leave the grid empty, and it then renders its no-records row.
        Assert.Empty(Filter(c, "txtFilterCognome", _Tag, "txtFilterNome", "Nx"))
        Assert.Contains("rgNoRecords", c.Html)
    End Sub

    <Fact>
    Public Sub ExpandingAMemberShowsItsCards()
        Dim a = Member("Na"), b = Member("Nb")
        Dim c1 = Card(a), c2 = Card(a), c3 = Card(b)
        Dim c = List("admin", "admin")
        Filter(c, "txtFilterCognome", _Tag)
        c.Post("__EVENTTARGET", Target(c, "rgClienti"), "__EVENTARGUMENT", "Expand:" & a)
        Dim detail = Regex.Match(c.Html, "class=""rgDetailTable"".*?</table>", RegexOptions.Singleline).Value
        Assert.Contains(c1, detail)
        Assert.Contains(c2, detail)
        Assert.DoesNotContain(c3, detail)
    End Sub

    <Fact>
    Public Sub DeletingSelectedMembersKeepsTheirCardsFree()
        Dim a = Member("Na"), b = Member("Nb"), k = Member("Nk")
        Dim ca = Card(a), cb = Card(b), ck = Card(k)
        Dim c = List("admin", "admin")
        Filter(c, "txtFilterCognome", _Tag)
        ' The selection goes out as the grid's "$sel" field with two IDs separated by a null
        ' character; confirming the question dialog deletes both members.
        c.Click("rbDlgQuestionYes", Target(c, "rgClienti") & "$sel", a & ControlChars.NullChar & b)
        Assert.Equal({k.ToString}.ToList, Keys(c, "rgClienti"))
        Assert.Equal(1L, CLng(_Db.ExecuteScalar("SELECT COUNT(*) FROM ClienteFidelity WHERE Cognome = @p0", _Tag)))
        ' The deleted members' cards stay but have no owner, while k keeps its card.
        Assert.Equal({-1, -1, k}, {Owner(ca), Owner(cb), Owner(ck)})
    End Sub

    <Fact>
    Public Sub ExcelExportHoldsTheFilteredMembersWithTheirCards()
        Dim a = Member("Na"), b = Member("Nb")
        Dim c1 = Card(a), c2 = Card(a)
        Dim c = List("admin", "admin")
        Filter(c, "txtFilterCognome", _Tag)
        ' Toolbar argument "6" starts the Excel export, whose body is an xlsx zip package.
        c.Post("__EVENTTARGET", Target(c, "tbMain"), "__EVENTARGUMENT", "6")
        Assert.Equal("application/vnd.openxmlformats-officedocument.spreadsheetml.sheet", c.ContentType)
        Using z As New ZipArchive(New IO.MemoryStream(c.Body))
            Dim sheet = XDocument.Load(z.Entries.First(Function(e) e.FullName.StartsWith("xl/worksheets/")).Open())
            ' Each sheet row becomes its inline text cells joined by "|".
            Dim rows = sheet.Descendants().Where(Function(e) e.Name.LocalName = "row").
                Select(Function(r) String.Join("|", r.Descendants().Where(Function(e) e.Name.LocalName = "t").Select(Function(t) t.Value))).ToList()
            ' A header plus one row per card: two for a, who has two cards, and one for b, who has
            ' none.
            Assert.Equal(4, rows.Count)
            Assert.Equal({True, True, True}, {rows(1).StartsWith($"Na|{_Tag}|") AndAlso rows(1).Contains(c1), rows(2).StartsWith($"Na|{_Tag}|") AndAlso rows(2).Contains(c2),
                                              rows(3).StartsWith($"Nb|{_Tag}|") AndAlso Not rows(3).Contains(_Tag & "|" & _Tag)})
        End Using
    End Sub

    <Fact>
    Public Sub NewMemberIsCreatedOnlyWithValidData()
        Assert.Contains("&IDUtente=2&Language=2", List("shopuser", "shop").Html)
        Dim c = Form("shopuser", "shop", -1)
        ' An empty name is refused with text 20000023 and nothing is stored.
        c.Click("rbSave", "txtNome", "", "txtCognome", _Tag)
        Assert.Contains(LocText(20000023, CodLingua.Inglese), c.Html)
        Assert.Equal(0L, CLng(_Db.ExecuteScalar("SELECT COUNT(*) FROM ClienteFidelity WHERE Cognome = @p0", _Tag)))
        c.Click("rbSave", "txtNome", "Nuovo", "txtCognome", _Tag, "txtEMail", "nuovo@example.com")
        ' A valid save shows text 20000004, and the new member's ID is placed in hfIDClienteFid.
        Assert.Contains(LocText(20000004, CodLingua.Inglese), c.Html)
        Dim t = _Db.GetDataTable("SELECT IDClienteFid, Nome, IndirizzoEMail FROM ClienteFidelity WHERE Cognome = @p0", _Tag)
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal({"Nuovo", "nuovo@example.com"}, {t.Rows(0)(1).ToString, t.Rows(0)(2).ToString})
        Assert.Equal(t.Rows(0)(0).ToString, c.Fields("hfIDClienteFid"))
    End Sub

    <Fact>
    Public Sub EditingAMemberLoadsAndKeepsItsData()
        Dim a = Member("Na", "333 1234567")
        Dim c = Form("admin", "admin", a)
        Assert.Equal({"Na", _Tag, "333 1234567"}, {c.Fields("txtNome"), c.Fields("txtCognome"), c.Fields("txtNumTelMobile")})
        ' Other fields are changed while name and phone are left alone; the date goes in as
        ' year-month-day.
        c.Click("rbSave", "txtCitta", "Bergamo", "ddlSesso", "2", "rdpDataNascita", "1980-05-17")
        ' admin works in Italian, so the confirmation comes in Italian.
        Assert.Contains(LocText(20000004, CodLingua.Italiano), c.Html)
        c = Form("admin", "admin", a)
        Assert.Equal({"Na", "Bergamo", "2", "1980-05-17"}, {c.Fields("txtNome"), c.Fields("txtCitta"), c.Fields("ddlSesso"), c.Fields("rdpDataNascita")})
    End Sub

    <Fact>
    Public Sub AssociatingACardChecksItsCodeAndOwner()
        Dim m = Member("Nm"), o = Member("No")
        Dim own = Card(m), other = Card(o), free = Card(-1)
        Dim c = Form("admin", "admin", m)
        Dim Associa = Function(code As String) c.Click("rbCardCodeConfirm", "txtCardCode", code)
        Dim msg = Function(code As Integer) LocText(code, CodLingua.Italiano)
        ' Empty code gives 20000015; a code never made gives 20000027; the member's own card gives
        ' 20000028 with the code; another member's card gives 20000029 with code, name and
        ' surname. Only a free card is linked.
        Assert.Contains(msg(20000015), Associa(""))
        Assert.Contains(msg(20000027), Associa(_Tag & "X"))
        Assert.Contains(String.Format(msg(20000028), own), Associa(own))
        Assert.Contains(String.Format(msg(20000029), other, "No", _Tag), Associa(other))
        Associa(free)
        Assert.Equal(m, Owner(free))
        Assert.Contains(free, Regex.Match(c.Html, "id=""rgCards"".*?</table>", RegexOptions.Singleline).Value)
    End Sub

    <Fact>
    Public Sub DissociatingSelectedCardsUnlinksThem()
        Dim m = Member("Nm")
        Dim codes = {Card(m), Card(m), Card(m)}
        Dim ids = codes.Select(Function(k) _Db.ExecuteScalar("SELECT IDTessFid FROM TesseraFidelity WHERE Codice = @p0", k).ToString).ToList
        Dim c = Form("admin", "admin", m)
        Assert.Equal(ids, Keys(c, "rgCards"))
        ' The cards grid shows a checkbox for selecting rows.
        Assert.Contains("type=""checkbox"" name=""rgCards$sel""", c.Html)
        Dim refused = String.Format(LocText(20000028, CodLingua.Italiano), codes(0))
        ' A refused association leaves its message on the page; after the dissociation neither
        ' that text nor the message dialog may show.
        Assert.Contains(refused, c.Click("rbCardCodeConfirm", "txtCardCode", codes(0)))
        c.Click("rbDlgQuestionYes", "rgCards$sel", ids(0) & ControlChars.NullChar & ids(1))
        Assert.Equal({ids(2)}.ToList, Keys(c, "rgCards"))
        Assert.DoesNotContain(refused, c.Html)
        Assert.DoesNotMatch("id=""rwDlgMsg""[^>]*display:block", c.Html)
        ' Both dissociated cards are free and the third still belongs to m.
        Assert.Equal({-1, -1, m}, codes.Select(AddressOf Owner))
    End Sub

    <Fact>
    Public Sub EditingAConsentStoresItAndItsDate()
        Dim m = Member("Nm")
        Dim c = Form("admin", "admin", m)
        ' Each round gives the checkbox state, the date as typed (day first) and as stored; the
        ' second round clears the flag, so a stored false is checked as well.
        For Each v In {(True, "15/03/2026", "2026-03-15"), (False, "01/04/2026", "2026-04-01")}
            ' The row index of consent 2 is found from the grid keys; Edit and Update both use it.
            Dim i = Keys(c, "rgConsensi").IndexOf("2")
            c.Post("__EVENTTARGET", "rgConsensi", "__EVENTARGUMENT", "Edit:" & i)
            ' The control name prefix of the row being edited, taken from its date field.
            Dim row = Regex.Match(c.Html, "name=""([^""]*)\$eData""").Groups(1).Value
            ' An unchecked box is posted as Nothing.
            c.Post("__EVENTTARGET", "rgConsensi", "__EVENTARGUMENT", "Update:" & i, row & "$eFLConsenso", If(v.Item1, "on", Nothing), row & "$eData", v.Item2)
            Dim r = _Db.GetDataTable("SELECT FLConsenso, DATE_FORMAT(Data, '%Y-%m-%d') FROM ClienteFidConsenso WHERE IDClienteFid = @p0 AND IDConsensoFid = 2", m).Rows(0)
            Assert.Equal({v.Item1.ToString, v.Item3}, {CBool(r(0)).ToString, r(1).ToString})
            Assert.Contains(v.Item2, c.Html)
        Next
    End Sub
End Class
