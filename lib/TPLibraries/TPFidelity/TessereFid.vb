Namespace TPFidelity

    ''' <summary>
    ''' Loyalty cards. TesseraFidelity.IDClienteFid holds the member's ID encrypted with the pass phrase given to the
    ''' constructor; the card list decrypts it (IDClienteFidEncoded, the plain ID) and joins the member.
    ''' </summary>
    Public Class TessereFid
        Inherits TPAnag.AnagBase

        Public Enum Stato
            NonAttiva = 0
            Attiva = 1
            Bloccata = 2
            Sostituita = 3
            Annullata = 4
        End Enum

        Public Enum ReplaceResult
            OK = 0
            OldCardNotFound
            OldCardInError
            CardReplaceBlackListed
            NoCardReplace
            CardReplaceLimitExceed
            NewCardNotFound
            NewCardInError
            NewCardAlreadyAssigned
            NewCardAssigned
            GenericError
        End Enum

        Public Class Fields
            Public Const IDTessFid As String = "IDTessFid"
            Public Const Codice As String = "Codice"
        End Class

        Public Structure TesseraFid
            Public ID As Integer
            Public Codice As String
            ''' <summary>The member's plain ID; -1 when the card is free.</summary>
            Public IDClienteFid As Integer
            Public Nome As String
            Public Cognome As String
            ''' <summary>-1 when the card has no shop.</summary>
            Public IDPV As Integer
            Public Stato As Stato
            Public DescrStato As String
            Public IDCategoriaTessFid As Integer
            Public IDCircuitoTessFid As Integer
            Public DataCreazione As Date
            Public DataEmissione As Date
            Public DataScadenza As Date
            Public DataPrimaSpesa As Date
            Public DataUltimaSpesa As Date
            Public CodTessFidMadre As String
            ''' <summary>Changed here, to be sent to the shops.</summary>
            Public Modificato As Boolean

            Public Sub SetDefault()
                ID = -1 : IDClienteFid = -1 : IDPV = -1 : Stato = TessereFid.Stato.NonAttiva : IDCategoriaTessFid = -1 : IDCircuitoTessFid = -1
                Codice = "" : Nome = "" : Cognome = "" : DescrStato = "" : CodTessFidMadre = "" : Modificato = False
                DataCreazione = NoDate : DataEmissione = NoDate : DataScadenza = NoDate : DataPrimaSpesa = NoDate : DataUltimaSpesa = NoDate
            End Sub
        End Structure

        ' The card list; @p0 is the pass phrase.
        Private Const Lista As String = "(SELECT v.*, c.IDClienteFid AS IDClienteFidEncoded, COALESCE(c.Nome, '') AS Nome, COALESCE(c.Cognome, '') AS Cognome, " &
            "COALESCE(c.DataNascita, DATE '1900-01-01') AS DataNascita FROM viewTesseraFidelity v LEFT JOIN ClienteFidelity c " &
            "ON c.IDClienteFid = CAST(DECRYPTBYPASSPHRASE(@p0, v.IDClienteFidCrypt) AS SIGNED)) AS viewTesseraFidelity"

        Private ReadOnly _DBParams As TPSqlServer.MSSqlServer.DBParameters
        Private ReadOnly _PassPhrase As String

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters, ByVal PassPhrase As String)
            MyBase.New(DBParams, "viewTesseraFidelity", "IDTessFid")
            _DBParams = DBParams
            _PassPhrase = PassPhrase
        End Sub

        ''' <summary>The shops the user may see, comma separated; Nothing for every shop (IDUtente -1, or no restriction).</summary>
        Friend Shared Function NegoziUtente(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters, ByVal IDUtente As Integer) As String
            If IDUtente = -1 Then Return Nothing
            Using u As New TPPosConfigurazioni.Utenti(DBParams)
                Dim pv As String() = u.GetItem(IDUtente).IDPVVisioneDati
                Return If(pv Is Nothing OrElse pv.Length = 0, Nothing, String.Join(",", pv))
            End Using
        End Function

        ''' <summary>SELECT Cols FROM the card list WHERE Filter (and the user's shops, @p1) ORDER BY Sort; Extra binds @p2, @p3.</summary>
        Private Function Query(ByVal Cols As String, ByVal Filter As String, ByVal Sort As String, ByVal IDUtente As Integer, ParamArray Extra() As Object) As DataTable
            Dim pv As String = NegoziUtente(_DBParams, IDUtente)
            Dim w As New List(Of String)
            If Not String.IsNullOrWhiteSpace(Filter) Then w.Add("(" & Filter & ")")
            If pv IsNot Nothing Then w.Add("FIND_IN_SET(IDPV, @p1) > 0")
            Dim sql As String = "SELECT " & Cols & " FROM " & Lista & If(w.Count > 0, " WHERE " & String.Join(" AND ", w), "") &
                If(String.IsNullOrWhiteSpace(Sort), "", " ORDER BY " & Sort)
            Return Db.GetDataTable(sql, New Object() {_PassPhrase, pv}.Concat(Extra).ToArray())
        End Function

        Public Overloads Function ItemList(ByVal Fields() As String, ByVal Filter As String, ByVal Sort As String, ByVal IDUtente As Integer) As DataTable
            Return Query(If(Fields Is Nothing OrElse Fields.Length = 0, "*", String.Join(",", Fields)), Filter, Sort, IDUtente)
        End Function

        Public Overrides Function ItemList(ByVal Fields() As String, ByVal Filter As String, ByVal Sort As String) As DataTable
            Return ItemList(Fields, Filter, Sort, -1)
        End Function

        Public Overrides Function Count(ByVal Filter As String) As Integer
            Return CInt(Query("COUNT(*)", Filter, Nothing, -1).Rows(0)(0))
        End Function

        ''' <summary>The IDTessFid of one 1-based page.</summary>
        Public Function GetPageIDs(ByVal Page As Integer, ByVal Size As Integer, ByVal Filter As String, ByVal Sort As String) As Collection(Of Integer)
            Return IDs(Query("IDTessFid", Filter, If(String.IsNullOrWhiteSpace(Sort), "", Sort & ",") & "IDTessFid LIMIT @p2 OFFSET @p3", -1, Size, (Math.Max(Page, 1) - 1) * Size))
        End Function

        Public Function GetItemIDs(ByVal Filter As String, ByVal Sort As String) As Collection(Of Integer)
            Return IDs(Query("IDTessFid", Filter, Sort, -1))
        End Function

        ''' <summary>The card's ID; -1 when no card has that code.</summary>
        Public Function GetItemID(ByVal Codice As String) As Integer
            Return CInt(If(Db.ExecuteScalar("SELECT IDTessFid FROM TesseraFidelity WHERE Codice = @p0", Codice), -1))
        End Function

        ''' <summary>The member of the card with that code; -1 when there is no such card or it is free.</summary>
        Public Function GetItemIDClienteFid(ByVal Codice As String) As Integer
            Return CInt(If(Db.ExecuteScalar("SELECT COALESCE(CAST(DECRYPTBYPASSPHRASE(@p0, IDClienteFid) AS SIGNED), -1) FROM TesseraFidelity WHERE Codice = @p1", _PassPhrase, Codice), -1))
        End Function

        ''' <summary>The card if the user may see it; defaults (ID -1, NonAttiva) otherwise.</summary>
        Public Function GetItem(ByVal ID As Integer, ByVal IDUtente As Integer) As TesseraFid
            Dim t As TesseraFid = Nothing
            t.SetDefault()
            For Each r As DataRow In Query("*", "IDTessFid = @p2", Nothing, IDUtente, ID).Rows
                t.ID = ID
                t.Codice = r("Codice").ToString()
                If Not IsDBNull(r("IDClienteFidEncoded")) Then t.IDClienteFid = CInt(r("IDClienteFidEncoded"))
                t.Nome = r("Nome").ToString()
                t.Cognome = r("Cognome").ToString()
                If Not IsDBNull(r("IDPV")) Then t.IDPV = CInt(r("IDPV"))
                t.Stato = CType(CInt(r("Stato")), Stato)
                t.DescrStato = r("DescrStatoTessFid").ToString()
                t.IDCategoriaTessFid = CInt(r("IDCategoriaTessFid"))
                t.IDCircuitoTessFid = CInt(r("IDCircuitoTessFid"))
                t.DataCreazione = CDate(r("DataCreazione"))
                t.DataEmissione = CDate(r("DataEmissione"))
                t.DataScadenza = CDate(r("DataScadenza"))
                t.DataPrimaSpesa = CDate(r("DataPrimaSpesa"))
                t.DataUltimaSpesa = CDate(r("DataUltimaSpesa"))
                t.CodTessFidMadre = r("CodTessFidMadre").ToString()
                t.Modificato = CBool(r("FLModificato"))
            Next
            Return t
        End Function

        ''' <summary>Saves the card; the member's ID is stored encrypted (none when IDClienteFid is not positive).</summary>
        Public Sub UpdItem(ByVal Item As TesseraFid)
            Db.ExecuteNonQuery("UPDATE TesseraFidelity SET IDClienteFid = ENCRYPTBYPASSPHRASE(@p0, @p1), IDPV = @p2, Stato = @p3, IDCategoriaTessFid = @p4, " &
                               "IDCircuitoTessFid = @p5, DataEmissione = @p6, DataScadenza = @p7, FLModificato = @p8 WHERE IDTessFid = @p9",
                               _PassPhrase, If(Item.IDClienteFid > 0, CObj(Item.IDClienteFid), Nothing), If(Item.IDPV > 0, CObj(Item.IDPV), Nothing),
                               CInt(Item.Stato), Item.IDCategoriaTessFid, Item.IDCircuitoTessFid, Item.DataEmissione, Item.DataScadenza, Item.Modificato, Item.ID)
        End Sub

        ''' <summary>Removes the member from the cards.</summary>
        Public Sub Dissocia(ByVal ParamArray IDTessFid() As Integer)
            For Each id As Integer In IDTessFid
                Db.ExecuteNonQuery("UPDATE TesseraFidelity SET IDClienteFid = NULL, FLModificato = 1 WHERE IDTessFid = @p0", id)
            Next
        End Sub

        ''' <summary>
        ''' Replaces the card OldCode with NewCode; both must be cards the user may see. The old card must be Attiva
        ''' (Bloccata: CardReplaceBlackListed; other states: OldCardInError), of a category whose cards may be replaced
        ''' (NoCardReplace) and replaced fewer times than the category allows (CardReplaceLimitExceed). The new card must
        ''' be another card (GenericError), Attiva (NewCardInError), free (NewCardAlreadyAssigned) and without balances
        ''' in collections not yet ended (NewCardAssigned). OK: the new card gets the member, the balances (added to its
        ''' own) and the old card as mother card; the old card is Sostituita and free. IDPV, when given, becomes the new
        ''' card's shop.
        ''' </summary>
        Public Function Replace(ByVal OldCode As String, ByVal NewCode As String, ByVal IDUtente As Integer, Optional ByVal IDPV As Integer? = Nothing) As ReplaceResult
            Dim pv As String = NegoziUtente(_DBParams, IDUtente)
            Dim sql As String = "SELECT t.IDTessFid, t.Stato, t.IDClienteFid IS NOT NULL AS Assegnata, t.NumSostituzioni, c.FLSostituibile, c.MaxSostituzioni, " &
                "(SELECT COUNT(*) FROM AccumulatoreFidelity_Saldo s JOIN AccumulatoreFidelity a ON a.IDAccumulatoreFid = s.IDAccumulatoreFid " &
                "JOIN RaccoltaFid r ON r.IDRaccoltaFid = a.IDRaccoltaFid WHERE s.IDTessFid = t.IDTessFid AND r.DataFine >= CURDATE()) AS SaldiValidi " &
                "FROM TesseraFidelity t JOIN CategoriaTessFid c ON c.IDCategoriaTessFid = t.IDCategoriaTessFid WHERE t.Codice = @p0 AND (@p1 IS NULL OR FIND_IN_SET(t.IDPV, @p1) > 0)"
            Dim TesseraVecchia As DataRow = Db.GetDataTable(sql, OldCode, pv).AsEnumerable().FirstOrDefault()
            If TesseraVecchia Is Nothing Then Return ReplaceResult.OldCardNotFound
            If CInt(TesseraVecchia("Stato")) = Stato.Bloccata Then Return ReplaceResult.CardReplaceBlackListed
            If CInt(TesseraVecchia("Stato")) <> Stato.Attiva Then Return ReplaceResult.OldCardInError
            If Not CBool(TesseraVecchia("FLSostituibile")) Then Return ReplaceResult.NoCardReplace
            If CInt(TesseraVecchia("NumSostituzioni")) >= CInt(TesseraVecchia("MaxSostituzioni")) Then Return ReplaceResult.CardReplaceLimitExceed
            Dim TesseraNuova As DataRow = Db.GetDataTable(sql, NewCode, pv).AsEnumerable().FirstOrDefault()
            If TesseraNuova Is Nothing Then Return ReplaceResult.NewCardNotFound
            If CInt(TesseraNuova("IDTessFid")) = CInt(TesseraVecchia("IDTessFid")) Then Return ReplaceResult.GenericError
            If CInt(TesseraNuova("Stato")) <> Stato.Attiva Then Return ReplaceResult.NewCardInError
            If CBool(TesseraNuova("Assegnata")) Then Return ReplaceResult.NewCardAlreadyAssigned
            If CInt(TesseraNuova("SaldiValidi")) > 0 Then Return ReplaceResult.NewCardAssigned

            Const ColonneSaldi As String = "SaldoInternoTotale,SaldoManualeTotale,SaldoCircolaritaTotale,SaldoPrenotatiTotale,SaldoUtilizzatiTotale"
            Const TabellaSaldi As String = "AccumulatoreFidelity_Saldo"
            Db.BeginTransaction()
            Try
                Db.ExecuteNonQuery("UPDATE TesseraFidelity n JOIN TesseraFidelity o ON o.IDTessFid = @p0 SET n.IDClienteFid = o.IDClienteFid, n.IDTessFidMadre = o.IDTessFid, " &
                                   "n.NumSostituzioni = o.NumSostituzioni + 1, n.DataEmissione = NOW(), n.FLModificato = 1, n.IDPV = COALESCE(@p2, n.IDPV) WHERE n.IDTessFid = @p1",
                                   TesseraVecchia("IDTessFid"), TesseraNuova("IDTessFid"), IDPV)
                Db.ExecuteNonQuery("UPDATE TesseraFidelity SET IDClienteFid = NULL, Stato = @p1, FLModificato = 1 WHERE IDTessFid = @p0", TesseraVecchia("IDTessFid"), CInt(Stato.Sostituita))
                Db.ExecuteNonQuery("INSERT INTO " & TabellaSaldi & " (IDTessFid,IDAccumulatoreFid,FLSaldoCasse,DataPrimaSpesa,DataUltimaSpesa," & ColonneSaldi & ") SELECT @p1,s.IDAccumulatoreFid,s.FLSaldoCasse," &
                                   "s.DataPrimaSpesa,s.DataUltimaSpesa,s." & ColonneSaldi.Replace(",", ",s.") & " FROM " & TabellaSaldi & " s WHERE s.IDTessFid = @p0 ON DUPLICATE KEY UPDATE " &
                                   String.Join(",", ColonneSaldi.Split(","c).Select(Function(Colonna) TabellaSaldi & "." & Colonna & " = " & TabellaSaldi & "." & Colonna & " + VALUES(" & Colonna & ")")), TesseraVecchia("IDTessFid"), TesseraNuova("IDTessFid"))
                Db.ExecuteNonQuery("DELETE FROM " & TabellaSaldi & " WHERE IDTessFid = @p0", TesseraVecchia("IDTessFid"))
                Db.CommitTransaction()
            Catch
                Db.RollbackTransaction()
                Throw
            End Try
            Return ReplaceResult.OK
        End Function
    End Class

End Namespace
