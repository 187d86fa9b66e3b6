Namespace TPFidelity

    ''' <summary>Loyalty operations across tables; each call uses its own connection.</summary>
    Public Class LogicaGestFid

        Public Enum AssegnazionePuntiManualiResult
            OK = 0
            TesseraNonTrovata
            AccumulatoreScanduto
            PuntiNonOK
        End Enum

        Private ReadOnly _DBParams As TPSqlServer.MSSqlServer.DBParameters
        Private ReadOnly _PassPhrase As String

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters, ByVal PassPhrase As String)
            _DBParams = DBParams
            _PassPhrase = PassPhrase
        End Sub

        ''' <summary>
        ''' The members that Filter (a WHERE fragment on viewClienteFidelity) selects, one row per card of theirs that
        ''' the user may see (one row with empty card columns when none), for the members' Excel export.
        ''' </summary>
        Public Function GetInfoClientiFidExportExcel(ByVal IDUtente As Integer, ByVal Filter As String) As DataTable
            Using db As New TPSqlServer.MSSqlServer(_DBParams)
                Return db.GetDataTable("SELECT c.Nome, c.Cognome, c.DescrSesso, c.DataNascita, c.IndirizzoEMail, c.Telefono1, c.Telefono2, c.TelMobile, c.Indirizzo, " &
                    "c.CAP, c.Citta, t.Codice, t.DescrStatoTessFid, t.DescrCatTessFid, t.DescrCircuitoTessFid, t.DataEmissione, t.DataScadenza " &
                    "FROM (SELECT * FROM viewClienteFidelity" & If(String.IsNullOrWhiteSpace(Filter), "", " WHERE " & Filter) & ") c " &
                    "LEFT JOIN viewTesseraFidelity t ON CAST(DECRYPTBYPASSPHRASE(@p0, t.IDClienteFidCrypt) AS SIGNED) = c.IDClienteFid " &
                    "AND (@p1 IS NULL OR FIND_IN_SET(t.IDPV, @p1) > 0) ORDER BY c.Cognome, c.Nome, c.IDClienteFid, t.Codice",
                    _PassPhrase, TessereFid.NegoziUtente(_DBParams, IDUtente))
            End Using
        End Function

        ''' <summary>
        ''' Gives Punti manual points on the accumulator to the card: a manual movement (CodTipoMov 2) at the shop (none
        ''' when IDPV is -1) and the card's manual balance on the accumulator grows. The accumulator must exist and its
        ''' collection must not have ended (AccumulatoreScanduto); points must not be negative (PuntiNonOK).
        ''' </summary>
        Public Function AssegnaPuntiManuali(ByVal IDTessFid As Integer, ByVal IDAccumulatoreFid As Integer, ByVal IDPV As Integer, ByVal Punti As Integer, ByVal Nota As String) As AssegnazionePuntiManualiResult
            Using db As New TPSqlServer.MSSqlServer(_DBParams)
                If CInt(db.ExecuteScalar("SELECT COUNT(*) FROM TesseraFidelity WHERE IDTessFid = @p0", IDTessFid)) = 0 Then Return AssegnazionePuntiManualiResult.TesseraNonTrovata
                If CInt(If(db.ExecuteScalar("SELECT r.DataFine >= CURDATE() FROM AccumulatoreFidelity a JOIN RaccoltaFid r ON r.IDRaccoltaFid = a.IDRaccoltaFid " &
                                            "WHERE a.IDAccumulatoreFid = @p0", IDAccumulatoreFid), 0)) = 0 Then Return AssegnazionePuntiManualiResult.AccumulatoreScanduto
                If Punti < 0 Then Return AssegnazionePuntiManualiResult.PuntiNonOK
                db.BeginTransaction()
                db.ExecuteNonQuery("INSERT INTO MovimentoFid (IDTessFid, IDAccumulatoreFid, IDPV, Data, CodTipoMov, Punti, Nota) VALUES (@p0, @p1, @p2, NOW(), 2, @p3, @p4)",
                                   IDTessFid, IDAccumulatoreFid, If(IDPV = -1, Nothing, CObj(IDPV)), Punti, Nota)
                db.ExecuteNonQuery("INSERT INTO AccumulatoreFidelity_Saldo (IDTessFid, IDAccumulatoreFid, SaldoManualeTotale) VALUES (@p0, @p1, @p2) " &
                                   "ON DUPLICATE KEY UPDATE SaldoManualeTotale = SaldoManualeTotale + VALUES(SaldoManualeTotale)", IDTessFid, IDAccumulatoreFid, Punti)
                db.CommitTransaction()
            End Using
            Return AssegnazionePuntiManualiResult.OK
        End Function
    End Class

End Namespace
