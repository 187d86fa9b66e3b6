Imports System.Text.RegularExpressions

Namespace TPFidelity

    ''' <summary>Loyalty members: lists read viewClienteFidelity, items are rows of ClienteFidelity.</summary>
    Public Class ClientiFid
        Inherits TPAnag.AnagBase

        ' Codes of InfoComuni 21, 17, 20, 19 and 18.
        Public Enum Titolo
            ''' <summary>
            ''' Titolo is never checked by CheckItem, so NotSpecified (0) is always accepted for it.
            ''' </summary>
            NotSpecified = 0
            Sig = 1
            Sigra = 2
            Dott = 3
        End Enum
        Public Enum Sesso
            ''' <summary>
            ''' With RequireProfile on, CheckItem rejects NotSpecified (0) here with InvalidGender;
            ''' the same holds for StatoCivile and LivelloIstruzione.
            ''' </summary>
            NotSpecified = 0
            Maschio = 1
            Femmina = 2
        End Enum
        Public Enum StatoCivile
            NotSpecified = 0
            CelibeNubile = 1
            Coniugato = 2
            Divorziato = 3
            Vedovo = 4
        End Enum
        Public Enum LivelloIstruzione
            NotSpecified = 0
            Elementare = 1
            Media = 2
            Diploma = 3
            Laurea = 4
        End Enum
        ''' <summary>
        ''' Professione is not checked by CheckItem; it is only read and written as its integer
        ''' code.
        ''' </summary>
        Public Enum Professione
            NotSpecified = 0
            Dipendente = 1
            Autonomo = 2
            Studente = 3
            Pensionato = 4
            Altro = 5
        End Enum

        ''' <summary>
        ''' Values 1 to 10 follow the order in which CheckItem tests them. A lower value therefore
        ''' means an earlier failed check, and each call reports only the first failure.
        ''' </summary>
        Public Enum CheckItemResult
            No_Error = 0
            InvalidName
            InvalidSurname
            InvalidBirthDate
            InvalidGender
            InvalidMaritalStatus
            InvalidInstructionLevel
            InvalidEmailAddress
            InvalidPhoneNumber
            MissingContacts
            Under18Client
        End Enum

        ''' <summary>A member; every field but ID is the ClienteFidelity column of the same name.</summary>
        Public Structure ClienteFid
            ''' <summary>
            ''' -1 (from SetDefault) marks a member not read or not stored yet. AddItem sets it, and
            ''' UpdItem and DelItem use it as the IDClienteFid key.
            ''' </summary>
            Public ID As Integer
            Public CodTitolo As Titolo
            Public Nome As String
            Public Cognome As String
            Public CodSesso As Sesso
            Public CodStatoCivile As StatoCivile
            Public CodLivelloIstruzione As LivelloIstruzione
            Public CodProfessione As Professione
            Public Telefono1 As String
            Public Telefono2 As String
            Public TelMobile As String
            Public IndirizzoEMail As String
            Public Indirizzo As String
            Public Citta As String
            Public Prov As String
            Public CAP As String
            ''' <summary>
            ''' NoDate (1/1/1900) means no birth date: CheckItem counts only dates after it as
            ''' given.
            ''' </summary>
            Public DataNascita As Date
            Public CittaNascita As String
            Public Nota As String

            ''' <summary>
            ''' A structure created as Nothing has ID 0, Nothing strings and 12:00 AM on 1/1/0001 as
            ''' its date. This sets the values the rest of the class treats as empty instead.
            ''' </summary>
            Public Sub SetDefault()
                ID = -1
                DataNascita = NoDate
                CodTitolo = Titolo.NotSpecified
                CodSesso = Sesso.NotSpecified
                CodStatoCivile = StatoCivile.NotSpecified
                CodLivelloIstruzione = LivelloIstruzione.NotSpecified
                CodProfessione = Professione.NotSpecified
                Nome = ""
                Cognome = ""
                Telefono1 = ""
                Telefono2 = ""
                TelMobile = ""
                IndirizzoEMail = ""
                Indirizzo = ""
                Citta = ""
                Prov = ""
                CAP = ""
                CittaNascita = ""
                Nota = ""
            End Sub
        End Structure

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            ' Lists, counts and pages read the view, while GetItem and the writes use the
            ' ClienteFidelity table. IDClienteFid is the paging key.
            MyBase.New(DBParams, "viewClienteFidelity", "IDClienteFid")
        End Sub

        ''' <summary>
        ''' Exposes the protected PageIDs. For example, Page 3 with Size 20 skips 40 rows, and Page
        ''' 0 or less is read as page 1. An empty Sort pages in IDClienteFid order.
        ''' </summary>
        Public Function GetPageIDs(ByVal Page As Integer, ByVal Size As Integer, ByVal Filter As String, ByVal Sort As String) As Collection(Of Integer)
            Return PageIDs(Page, Size, Filter, Sort)
        End Function

        ''' <summary>The member; defaults (ID -1) when there is none.</summary>
        Public Function GetItem(ByVal ID As Integer) As ClienteFid
            Dim AnaFid As ClienteFid = Nothing
            ' SetDefault changes this local copy, so a missing member comes back with ID -1 and
            ' empty fields.
            AnaFid.SetDefault()
            ' With no row the defaults stay. Each row found overwrites every field, so the last
            ' row read wins.
            For Each Riga As DataRow In Db.GetDataTable("SELECT * FROM ClienteFidelity WHERE IDClienteFid = @p0", ID).Rows
                ' The ID comes from the argument, not from the row.
                AnaFid.ID = ID
                ' CType does not check the code, so a stored number with no enum member is kept as
                ' that number.
                AnaFid.CodTitolo = CType(CInt(Riga("CodTitolo")), Titolo)
                AnaFid.Nome = Riga("Nome").ToString()
                AnaFid.Cognome = Riga("Cognome").ToString()
                AnaFid.CodSesso = CType(CInt(Riga("CodSesso")), Sesso)
                AnaFid.CodStatoCivile = CType(CInt(Riga("CodStatoCivile")), StatoCivile)
                AnaFid.CodLivelloIstruzione = CType(CInt(Riga("CodLivelloIstruzione")), LivelloIstruzione)
                AnaFid.CodProfessione = CType(CInt(Riga("CodProfessione")), Professione)
                AnaFid.Telefono1 = Riga("Telefono1").ToString()
                AnaFid.Telefono2 = Riga("Telefono2").ToString()
                AnaFid.TelMobile = Riga("TelMobile").ToString()
                AnaFid.IndirizzoEMail = Riga("IndirizzoEMail").ToString()
                AnaFid.Indirizzo = Riga("Indirizzo").ToString()
                AnaFid.Citta = Riga("Citta").ToString()
                AnaFid.Prov = Riga("Prov").ToString()
                AnaFid.CAP = Riga("CAP").ToString()
                AnaFid.DataNascita = CDate(Riga("DataNascita"))
                AnaFid.CittaNascita = Riga("CittaNascita").ToString()
                AnaFid.Nota = Riga("Nota").ToString()
            Next
            Return AnaFid
        End Function

        ''' <summary>The values of the ClienteFidelity columns that AddItem and UpdItem write, in the order of their parameters @p0..@p17.</summary>
        Private Shared Function Valori(ByVal Item As ClienteFid) As Object()
            ' The position of each value is its parameter number: index 0 binds @p0 through index
            ' 17 for @p17. Reordering here breaks both AddItem and UpdItem. The enums are sent as
            ' their integer codes.
            Return New Object() {CInt(Item.CodTitolo), Item.Nome, Item.Cognome, CInt(Item.CodSesso), CInt(Item.CodStatoCivile),
                                 CInt(Item.CodLivelloIstruzione), CInt(Item.CodProfessione), Item.Telefono1, Item.Telefono2, Item.TelMobile,
                                 Item.IndirizzoEMail, Item.Indirizzo, Item.Citta, Item.Prov, Item.CAP, Item.DataNascita, Item.CittaNascita, Item.Nota}
        End Function

        ''' <summary>Inserts the member and sets its new ID into Item.</summary>
        Public Sub AddItem(ByRef Item As ClienteFid)
            ' Item is ByRef so the caller's copy receives the ID returned by the insert.
            Item.ID = Db.ExecuteInsert("INSERT INTO ClienteFidelity (CodTitolo, Nome, Cognome, CodSesso, CodStatoCivile, CodLivelloIstruzione, CodProfessione, " &
                                       "Telefono1, Telefono2, TelMobile, IndirizzoEMail, Indirizzo, Citta, Prov, CAP, DataNascita, CittaNascita, Nota) " &
                                       "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17)",
                                       Valori(Item))
        End Sub

        Public Sub UpdItem(ByVal Item As ClienteFid)
            ' The ID appended after the 18 values lands at index 18, which binds @p18 in the WHERE
            ' clause.
            Db.ExecuteNonQuery("UPDATE ClienteFidelity SET CodTitolo = @p0, Nome = @p1, Cognome = @p2, CodSesso = @p3, CodStatoCivile = @p4, " &
                               "CodLivelloIstruzione = @p5, CodProfessione = @p6, Telefono1 = @p7, Telefono2 = @p8, TelMobile = @p9, IndirizzoEMail = @p10, " &
                               "Indirizzo = @p11, Citta = @p12, Prov = @p13, CAP = @p14, DataNascita = @p15, CittaNascita = @p16, Nota = @p17 " &
                               "WHERE IDClienteFid = @p18",
                               Valori(Item).Concat({Item.ID}).ToArray())
        End Sub

        ''' <summary>Deletes the member and its consents (the caller dissociates its cards first).</summary>
        Public Sub DelItem(ByVal Item As ClienteFid)
            ' The consent rows that point at the member are removed before the member row itself.
            Db.ExecuteNonQuery("DELETE FROM ClienteFidConsenso WHERE IDClienteFid = @p0", Item.ID)
            Db.ExecuteNonQuery("DELETE FROM ClienteFidelity WHERE IDClienteFid = @p0", Item.ID)
        End Sub

        ''' <summary>
        ''' The checks, in order: name or surname empty -> InvalidName / InvalidSurname; birth date in the future, or
        ''' none (1/1/1900) while RequireBirthDate is on -> InvalidBirthDate; RequireProfile on: sex, marital status and education must be
        ''' specified (InvalidGender, InvalidMaritalStatus, InvalidInstructionLevel); an e-mail given that is not
        ''' name@domain.tld -> InvalidEmailAddress; a phone given that is not a phone number (optional +, then 6 to 20
        ''' digits, spaces, . / -, starting and ending with a digit) -> InvalidPhoneNumber; RequireContacts on: at least one phone or
        ''' the e-mail (MissingContacts); RequireAdult on: a member whose birth date is given must be 18 or older (Under18Client).
        ''' RequireProfile, RequireBirthDate, RequireContacts and RequireAdult are the FidelityCliente settings 2..5.
        ''' </summary>
        Public Function CheckItem(ByVal Item As ClienteFid, ByVal RequireProfile As Boolean, ByVal RequireBirthDate As Boolean, ByVal RequireContacts As Boolean, ByVal RequireAdult As Boolean) As CheckItemResult
            ' Whitespace-only names fail as well as empty ones. Name is tested before surname, so
            ' a member missing both gets InvalidName.
            If String.IsNullOrWhiteSpace(Item.Nome) Then Return CheckItemResult.InvalidName
            If String.IsNullOrWhiteSpace(Item.Cognome) Then Return CheckItemResult.InvalidSurname
            ' Only dates strictly after NoDate count as a given birth date.
            Dim conData As Boolean = Item.DataNascita > NoDate
            ' A future date fails even when RequireBirthDate is off. Today's date is accepted.
            If Item.DataNascita > Date.Today OrElse (RequireBirthDate AndAlso Not conData) Then Return CheckItemResult.InvalidBirthDate
            ' The three profile checks run only with RequireProfile on, in the order gender,
            ' marital status, education.
            If RequireProfile AndAlso Item.CodSesso = Sesso.NotSpecified Then Return CheckItemResult.InvalidGender
            If RequireProfile AndAlso Item.CodStatoCivile = StatoCivile.NotSpecified Then Return CheckItemResult.InvalidMaritalStatus
            If RequireProfile AndAlso Item.CodLivelloIstruzione = LivelloIstruzione.NotSpecified Then Return CheckItemResult.InvalidInstructionLevel
            If Not String.IsNullOrWhiteSpace(Item.IndirizzoEMail) AndAlso Not Regex.IsMatch(Item.IndirizzoEMail.Trim(), "^[^@\s]+@[^@\s]+\.[^@\s.]+$") Then Return CheckItemResult.InvalidEmailAddress
            Dim tel As String() = {Item.Telefono1, Item.Telefono2, Item.TelMobile}
            ' After an optional +, the number must be 6 to 20 characters: a digit, 4 to 18 digits,
            ' spaces, dots, slashes or hyphens, then a digit. For example, "+39 02 1234" passes
            ' (10 characters after +), but "12345" fails (only 5). Blank fields are skipped.
            If tel.Any(Function(t) Not String.IsNullOrWhiteSpace(t) AndAlso Not Regex.IsMatch(t.Trim(), "^\+?[0-9][0-9 ./-]{4,18}[0-9]$")) Then Return CheckItemResult.InvalidPhoneNumber
            ' Runs after the format checks, so a malformed phone yields InvalidPhoneNumber rather
            ' than being counted as a contact. Here a contact means any non-blank phone or e-mail.
            If RequireContacts AndAlso tel.Concat({Item.IndirizzoEMail}).All(Function(t) String.IsNullOrWhiteSpace(t)) Then Return CheckItemResult.MissingContacts
            ' A member whose 18th birthday is today passes; one whose 18th birthday is tomorrow
            ' gets Under18Client. With no birth date given, this check is skipped.
            If RequireAdult AndAlso conData AndAlso Item.DataNascita.AddYears(18) > Date.Today Then Return CheckItemResult.Under18Client
            ' Reached only when every enabled check has passed.
            Return CheckItemResult.No_Error
        End Function
    End Class

End Namespace
