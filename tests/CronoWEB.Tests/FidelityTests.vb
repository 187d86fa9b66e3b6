Imports TPFidelity
Imports TPFidelity.ClientiFid
Imports TPFidelity.TessereFid

''' <summary>TPFidelity through the libraries as the pages call them; every test makes its own cards and members and removes them.</summary>
Public Class FidelityTests
    Implements IDisposable

    ''' <summary>
    ''' Pass phrase of the encrypted member column, given to TessereFid and LogicaGestFid as well.
    ''' </summary>
    Private Const Pass As String = "NvCronoFid2026"
    ''' <summary>
    ''' Prefix of card codes and member surnames made by this test instance; Dispose deletes by it.
    ''' </summary>
    Private ReadOnly _Pfx As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 10)
    Private ReadOnly _Members As New List(Of Integer)
    Private ReadOnly _Db As New TPSqlServer.MSSqlServer(DBParams)
    ''' <summary>
    ''' Counter numbering the card codes, so the first one is prefix1.
    ''' </summary>
    Private _N As Integer

    ''' <summary>A member added as the member page adds it.</summary>
    Private Function NewMember() As Integer
        Using cli As New ClientiFid(DBParams)
            Dim c As ClienteFid = Nothing
            c.SetDefault()
            c.Nome = "Test" : c.Cognome = _Pfx
            cli.AddItem(c)
            ' The id kept for Dispose is c.ID as it stands after AddItem.
            _Members.Add(c.ID)
            Return c.ID
        End Using
    End Function

    ''' <summary>A card with a unique code (member stored encrypted); returns its code.</summary>
    Private Function NewCard(ByVal Stato As Stato, Optional ByVal IDCliente As Integer = -1, Optional ByVal IDPV As Integer = 1, Optional ByVal IDCat As Integer = 1, Optional ByVal NumSost As Integer = 0) As String
        _N += 1
        Dim code As String = _Pfx & _N
        ' The member id is encrypted with Pass, and Nothing leaves the card without a member; the
        ' circuit is 1 for every card made here.
        _Db.ExecuteNonQuery("INSERT INTO TesseraFidelity (Codice, IDClienteFid, IDCategoriaTessFid, IDCircuitoTessFid, IDPV, Stato, NumSostituzioni) VALUES (@p0, ENCRYPTBYPASSPHRASE(@p1, @p2), @p3, 1, @p4, @p5, @p6)",
                            code, Pass, If(IDCliente = -1, Nothing, CObj(IDCliente)), IDCat, IDPV, CInt(Stato), NumSost)
        Return code
    End Function

    Private Function ID(ByVal Code As String) As Integer
        Using t As New TessereFid(DBParams, Pass)
            Return t.GetItemID(Code)
        End Using
    End Function

    Private Function Saldo(ByVal IDTess As Integer, ByVal IDAcc As Integer, ByVal Col As String) As Integer
        Using s As New AccumulatoreFidelity_Saldi(DBParams)
            ' Filters on the card and accumulator ids; no row reads as 0.
            Dim dt As DataTable = s.ItemList(Nothing, $"{AccumulatoreFidelity_Saldi.Fields.IDTessFid} = {IDTess} AND IDAccumulatoreFid = {IDAcc}", Nothing)
            Return If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)(Col)))
        End Using
    End Function

    Private Shared Function MembersFilter(ByVal CodeLike As String) As String
        ' Members owning a card whose code matches the LIKE pattern, compared with the decrypted
        ' member id as text; the pattern is spliced into the SQL.
        Return $"viewClienteFidelity.IDClienteFid IN (SELECT CAST(DECRYPTBYPASSPHRASE('{Pass}', IDClienteFid) AS VARCHAR(MAX)) FROM TesseraFidelity WHERE Codice LIKE '{CodeLike}')"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _Db.ExecuteNonQuery("DELETE s FROM AccumulatoreFidelity_Saldo s JOIN TesseraFidelity t ON t.IDTessFid = s.IDTessFid WHERE t.Codice LIKE @p0", _Pfx & "%")
        _Db.ExecuteNonQuery("DELETE m FROM MovimentoFid m JOIN TesseraFidelity t ON t.IDTessFid = m.IDTessFid WHERE t.Codice LIKE @p0", _Pfx & "%")
        _Db.ExecuteNonQuery("DELETE FROM TesseraFidelity WHERE Codice LIKE @p0", _Pfx & "%")
        Using cli As New ClientiFid(DBParams)
            For Each m As Integer In _Members
                ' Each member added by NewMember is deleted through the library, after its cards
                ' are gone.
                cli.DelItem(cli.GetItem(m))
            Next
        End Using
        _Db.Dispose()
    End Sub

    <Fact>
    Public Sub CheckItem_EachRule()
        Using cli As New ClientiFid(DBParams)
            Dim ok As ClienteFid = Nothing
            ok.SetDefault()
            ok.Nome = "Ada" : ok.Cognome = "Byron" : ok.DataNascita = New Date(1990, 5, 1)
            ok.CodSesso = Sesso.Femmina : ok.CodStatoCivile = StatoCivile.Coniugato : ok.CodLivelloIstruzione = LivelloIstruzione.Laurea
            ' Spaces, dots, dashes and a leading + pass as a phone number.
            ok.TelMobile = "+39 333 123.45-67" : ok.IndirizzoEMail = "ada@example.com"
            ' From the calls below: the first flag demands gender, marital status and education,
            ' the second a plausible birth date, the third a contact, the fourth age 18; blank
            ' name or surname, a future birth date and a malformed e-mail or phone fail with every
            ' flag off.
            Assert.Equal(CheckItemResult.No_Error, cli.CheckItem(ok, True, True, True, True))

            Dim c As ClienteFid = ok : c.Nome = " "
            Assert.Equal(CheckItemResult.InvalidName, cli.CheckItem(c, False, False, False, False))
            c = ok : c.Cognome = ""
            Assert.Equal(CheckItemResult.InvalidSurname, cli.CheckItem(c, False, False, False, False))

            c = ok : c.DataNascita = Date.Today.AddDays(1)
            Assert.Equal(CheckItemResult.InvalidBirthDate, cli.CheckItem(c, False, False, False, False))
            ' 1 January 1900 fails only when the second flag is set.
            c = ok : c.DataNascita = New Date(1900, 1, 1)
            Assert.Equal(CheckItemResult.InvalidBirthDate, cli.CheckItem(c, False, True, False, False))
            Assert.Equal(CheckItemResult.No_Error, cli.CheckItem(c, True, False, True, True))

            c = ok : c.CodSesso = Sesso.NotSpecified
            Assert.Equal(CheckItemResult.InvalidGender, cli.CheckItem(c, True, False, False, False))
            Assert.Equal(CheckItemResult.No_Error, cli.CheckItem(c, False, True, True, True))
            c = ok : c.CodStatoCivile = StatoCivile.NotSpecified
            Assert.Equal(CheckItemResult.InvalidMaritalStatus, cli.CheckItem(c, True, False, False, False))
            c = ok : c.CodLivelloIstruzione = LivelloIstruzione.NotSpecified
            Assert.Equal(CheckItemResult.InvalidInstructionLevel, cli.CheckItem(c, True, False, False, False))

            c = ok : c.IndirizzoEMail = "ada@example"
            Assert.Equal(CheckItemResult.InvalidEmailAddress, cli.CheckItem(c, False, False, False, False))
            c = ok : c.Telefono2 = "chiamami"
            Assert.Equal(CheckItemResult.InvalidPhoneNumber, cli.CheckItem(c, False, False, False, False))

            c = ok : c.TelMobile = "" : c.IndirizzoEMail = " "
            ' With mobile empty and e-mail blank, only the third flag reports MissingContacts.
            Assert.Equal(CheckItemResult.MissingContacts, cli.CheckItem(c, False, False, True, False))
            Assert.Equal(CheckItemResult.No_Error, cli.CheckItem(c, True, True, False, True))

            ' One day short of 18 years fails only with the fourth flag.
            c = ok : c.DataNascita = Date.Today.AddYears(-18).AddDays(1)
            Assert.Equal(CheckItemResult.Under18Client, cli.CheckItem(c, False, False, False, True))
            Assert.Equal(CheckItemResult.No_Error, cli.CheckItem(c, True, True, True, False))
        End Using
    End Sub

    <Fact>
    Public Sub Replace_EachResult()
        Dim m As Integer = NewMember()
        Dim activeOld As String = NewCard(Stato.Attiva, m)
        Dim free As String = NewCard(Stato.Attiva)
        Using t As New TessereFid(DBParams, Pass)
            ' The third argument is -1 or 2: with 2, an old card of shop 3 or a new card of shop 4
            ' is not found, while the cards of shop 1 used below pass.
            Assert.Equal(ReplaceResult.OldCardNotFound, t.Replace(_Pfx & "X", free, -1))
            Assert.Equal(ReplaceResult.OldCardNotFound, t.Replace(NewCard(Stato.Attiva, m, 3), free, 2))
            Assert.Equal(ReplaceResult.CardReplaceBlackListed, t.Replace(NewCard(Stato.Bloccata, m), free, -1))
            Assert.Equal(ReplaceResult.OldCardInError, t.Replace(NewCard(Stato.Sostituita), free, -1))
            ' Category 3 refuses replacement; category 2 refuses a card already replaced once.
            Assert.Equal(ReplaceResult.NoCardReplace, t.Replace(NewCard(Stato.Attiva, m, IDCat:=3), free, -1))
            Assert.Equal(ReplaceResult.CardReplaceLimitExceed, t.Replace(NewCard(Stato.Attiva, m, IDCat:=2, NumSost:=1), free, -1))
            Assert.Equal(ReplaceResult.NewCardNotFound, t.Replace(activeOld, _Pfx & "X", -1))
            Assert.Equal(ReplaceResult.NewCardNotFound, t.Replace(activeOld, NewCard(Stato.Attiva, IDPV:=4), 2))
            ' The same card as old and new gives GenericError.
            Assert.Equal(ReplaceResult.GenericError, t.Replace(activeOld, activeOld, -1))
            Assert.Equal(ReplaceResult.NewCardInError, t.Replace(activeOld, NewCard(Stato.NonAttiva), -1))
            ' A new card that already has another member is refused.
            Assert.Equal(ReplaceResult.NewCardAlreadyAssigned, t.Replace(activeOld, NewCard(Stato.Attiva, NewMember()), -1))
            Dim withBalance As String = NewCard(Stato.Attiva)
            Dim l As New LogicaGestFid(DBParams, Pass)
            Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.OK, l.AssegnaPuntiManuali(ID(withBalance), 3, 1, 5, Nothing))
            ' A free card holding points is refused with NewCardAssigned, and activeOld stays
            ' replaceable, as the OK below shows.
            Assert.Equal(ReplaceResult.NewCardAssigned, t.Replace(activeOld, withBalance, -1))

            ' Balances moved: 70 manual points in the open collection; 12 + 30 in the ended one, where the new card had some.
            Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.OK, l.AssegnaPuntiManuali(ID(activeOld), 3, 1, 70, Nothing))
            ' Accumulator 1 balances before the move: 30 on free and 12 on activeOld.
            _Db.ExecuteNonQuery("INSERT INTO AccumulatoreFidelity_Saldo (IDTessFid, IDAccumulatoreFid, SaldoInternoTotale) VALUES (@p0, 1, 30), (@p1, 1, 12)", ID(free), ID(activeOld))
            Assert.Equal(ReplaceResult.OK, t.Replace(activeOld, free, 2))

            Assert.Equal(m, t.GetItemIDClienteFid(free))
            ' The old card keeps no member, read as -1, and turns Sostituita; the new one records
            ' the old code as its mother card.
            Assert.Equal(-1, t.GetItemIDClienteFid(activeOld))
            Dim o As TesseraFid = t.GetItem(ID(activeOld), -1)
            Dim n As TesseraFid = t.GetItem(ID(free), -1)
            Assert.Equal(Stato.Sostituita, o.Stato)
            Assert.Equal(activeOld, n.CodTessFidMadre)
            Assert.Equal(70, Saldo(n.ID, 3, "SaldoManualeTotale"))
            ' Manual 70 moved to accumulator 3 of the new card and 30 + 12 = 42 internal on
            ' accumulator 1; the old card's manual balance is then 0.
            Assert.Equal(42, Saldo(n.ID, 1, "SaldoInternoTotale"))
            Assert.Equal(0, Saldo(o.ID, 3, "SaldoManualeTotale"))
        End Using
    End Sub

    <Fact>
    Public Sub AssegnaPuntiManuali_EachResult()
        Dim card As Integer = ID(NewCard(Stato.Attiva))
        Dim l As New LogicaGestFid(DBParams, Pass)
        ' Card id -5 does not exist.
        Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.TesseraNonTrovata, l.AssegnaPuntiManuali(-5, 3, 1, 10, Nothing))
        ' Accumulator 1 and accumulator id -1 both give AccumulatoreScanduto.
        Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.AccumulatoreScanduto, l.AssegnaPuntiManuali(card, 1, 1, 10, Nothing))
        Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.AccumulatoreScanduto, l.AssegnaPuntiManuali(card, -1, 1, 10, Nothing))
        ' Negative points are refused and store nothing, so the card total stays 0.
        Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.PuntiNonOK, l.AssegnaPuntiManuali(card, 3, 1, -1, Nothing))
        Assert.Equal(0, Saldo(card, 3, "SaldoTotaleTessera"))
        Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.OK, l.AssegnaPuntiManuali(card, 3, 1, 25, "test"))
        ' Shop -1 is accepted; 25 + 15 = 40 in both the manual and the card total, with two
        ' movements of type 2 on accumulator 3.
        Assert.Equal(LogicaGestFid.AssegnazionePuntiManualiResult.OK, l.AssegnaPuntiManuali(card, 3, -1, 15, Nothing))
        Assert.Equal(40, Saldo(card, 3, "SaldoManualeTotale"))
        Assert.Equal(40, Saldo(card, 3, "SaldoTotaleTessera"))
        Assert.Equal(2L, CLng(_Db.ExecuteScalar("SELECT COUNT(*) FROM MovimentoFid WHERE IDTessFid = @p0 AND CodTipoMov = 2 AND IDAccumulatoreFid = 3", card)))
    End Sub

    <Fact>
    Public Sub ExportExcel_MembersOfTheFilterWithTheirCards()
        ' bare has no cards and joins the filter only by its id.
        Dim m As Integer = NewMember(), bare As Integer = NewMember()
        Dim c1 As String = NewCard(Stato.Attiva, m, 1), c3 As String = NewCard(Stato.Bloccata, m, 3)
        Dim f As String = MembersFilter(_Pfx & "%") & $" OR viewClienteFidelity.IDClienteFid = {bare}"
        Dim l As New LogicaGestFid(DBParams, Pass)
        Dim dt As DataTable = l.GetInfoClientiFidExportExcel(1, f)
        For Each col As String In {"Nome", "Cognome", "DescrSesso", "DataNascita", "IndirizzoEMail", "Telefono1", "Telefono2", "TelMobile", "Indirizzo", "CAP", "Citta", "Codice", "DescrStatoTessFid", "DescrCatTessFid", "DescrCircuitoTessFid", "DataEmissione", "DataScadenza"}
            Assert.True(dt.Columns.Contains(col), col)
        Next
        ' Rows come as c1, c3, then bare with an empty Codice; each listed column must exist.
        Assert.Equal({c1, c3, ""}, dt.Rows.Cast(Of DataRow)().Select(Function(r) r("Codice").ToString()))
        Assert.Equal("Bloccata", dt.Rows.Cast(Of DataRow)().First(Function(r) r("Codice").ToString() = c3)("DescrStatoTessFid"))
        ' With 2 as first argument only c1 comes back for the same members.
        Assert.Equal({c1}, l.GetInfoClientiFidExportExcel(2, MembersFilter(_Pfx & "%")).Rows.Cast(Of DataRow)().Select(Function(r) r("Codice").ToString()))
    End Sub

    <Fact>
    Public Sub Consensi_OneRowPerTypeAndAddItemStores()
        Dim m As Integer = NewMember()
        ' A new member already has one consent row per ConsensoFid type, each with FLConsenso
        ' null.
        Dim types As Integer = CInt(_Db.ExecuteScalar("SELECT COUNT(*) FROM ConsensoFid"))
        Using k As New ClienteFidConsensi(DBParams)
            Dim dt As DataTable = k.ItemList(Nothing, $"IDClienteFid = {m}", Nothing)
            Assert.Equal(types, dt.Rows.Count)
            Assert.All(dt.Rows.Cast(Of DataRow)(), Sub(r) Assert.True(IsDBNull(r("FLConsenso"))))
            Dim c As ClienteFidConsensi.ClienteFidConsenso = k.GetItem(m, 2)
            Assert.False(c.Consenso)
            c.Consenso = True : c.Data = New Date(2026, 3, 1)
            ' Storing consent 2 with a date keeps the row count equal to the number of types, and
            ' the flag reads back True.
            k.AddItem(c)
            c = k.GetItem(m, 2)
            Assert.True(c.Consenso)
            Assert.Equal(New Date(2026, 3, 1), c.Data)
            dt = k.ItemList(Nothing, $"IDClienteFid = {m}", Nothing)
            Assert.Equal(types, dt.Rows.Count)
            Assert.True(CBool(dt.Select("IDConsensoFid = 2")(0)("FLConsenso")))
        End Using
    End Sub
End Class
