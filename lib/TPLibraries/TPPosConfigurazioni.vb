Imports System.Text

Namespace TPPosConfigurazioni

    ''' <summary>The settings (CodTipo, Codice, binary Valore), read once (the object lives in Application).</summary>
    Public Class Configurazioni
        Public Enum TipoConf
            Web = 1
            FidelityCliente = 2
            DatiUtenteManagerCronos = 3
            LoyaltyConf = 4
        End Enum

        Public Enum Web
            Coding_ID = 1
        End Enum

        Public Enum CodConf
            DatiUtenteManagerCronos_CodGruppoPV = 1
        End Enum

        Private ReadOnly _Valori As New Dictionary(Of String, String)

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            Using db As New TPSqlServer.MSSqlServer(DBParams)
                For Each r As DataRow In db.GetDataTable("SELECT CodTipo, Codice, Valore FROM Configurazioni WHERE Valore IS NOT NULL").Rows
                    _Valori(r("CodTipo") & "|" & r("Codice")) = Encoding.UTF8.GetString(CType(r("Valore"), Byte()))
                Next
            End Using
        End Sub

        ''' <summary>The stored binary value as text; Nothing when there is none.</summary>
        Public Function GetConfValBinary(ByVal Tipo As TipoConf, ByVal Codice As Integer) As String
            Dim s As String = Nothing
            _Valori.TryGetValue(CInt(Tipo) & "|" & Codice, s)
            Return s
        End Function

        ''' <summary>True when the value is "1" or "true"; Default when there is none.</summary>
        Public Function GetConfValBoolean(ByVal Tipo As TipoConf, ByVal Codice As Integer, ByVal [Default] As Boolean) As Boolean
            Dim s As String = GetConfValBinary(Tipo, Codice)
            If s Is Nothing Then Return [Default]
            Return s.Trim() = "1" OrElse s.Trim().Equals("true", StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class Utenti
        Inherits TPAnag.AnagBase

        <Serializable>
        Public Structure Utente
            Public ID As Integer
            Public Password As String
            Public Lingua As TPBase.Enumerati.CodLingua
            ''' <summary>The IDPV of the shops the user may see; empty for all.</summary>
            Public IDPVVisioneDati() As String

            Public Sub SetDefault()
                ID = -1
                Password = String.Empty
                Lingua = TPBase.Enumerati.CodLingua.Italiano
                IDPVVisioneDati = New String() {}
            End Sub
        End Structure

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "Utenti", "ID")
        End Sub

        ''' <summary>The ID of the user named UserName; -1 when none.</summary>
        Public Function GetItemID(ByVal UserName As String) As Integer
            Return CInt(If(Db.ExecuteScalar("SELECT ID FROM Utenti WHERE UserName = @p0", UserName), -1))
        End Function

        ''' <summary>The user (defaults with ID -1 when none) with the shops of UtentiPuntiVendita.</summary>
        Public Function GetItem(ByVal ID As Integer) As Utente
            Dim u As Utente = Nothing
            u.SetDefault()
            Dim dt As DataTable = Db.GetDataTable("SELECT ID, Password, CodLingua, (SELECT GROUP_CONCAT(IDPV ORDER BY IDPV) FROM UtentiPuntiVendita WHERE IDUtente = Utenti.ID) AS PV FROM Utenti WHERE ID = @p0", ID)
            If dt.Rows.Count > 0 Then
                Dim r As DataRow = dt.Rows(0)
                u.ID = CInt(r("ID"))
                u.Password = r("Password").ToString()
                u.Lingua = CType(CInt(r("CodLingua")), TPBase.Enumerati.CodLingua)
                If Not IsDBNull(r("PV")) Then u.IDPVVisioneDati = r("PV").ToString().Split(","c)
            End If
            Return u
        End Function
    End Class

    ''' <summary>The log of the shops' data flows, read from viewLogFlussi.</summary>
    Public Class LogFlussi
        Inherits TPAnag.AnagBase

        Public Enum Tipo
            Importazione = 1
            Esportazione = 2
            RipristinoBackupPC = 3
            BackupPC = 4
            StoricoPrezzi_ScartatiItem = 5
            Informativo_CancellazioneFlussoDaVPN_DaFarsi = 6
            Informativo_CancellazioneFlussoDaVPN_InCorso = 7
        End Enum

        Public Sub New(ByVal DBParams As TPSqlServer.MSSqlServer.DBParameters)
            MyBase.New(DBParams, "viewLogFlussi", "IDLogFlusso")
        End Sub

        ''' <summary>The IDLogFlusso of one 1-based page; ties of Sort are broken by ID so pages do not overlap.</summary>
        Public Function GetPageIDs(ByVal Page As Integer, ByVal Size As Integer, ByVal Filter As String, ByVal Sort As String) As String()
            If Not String.IsNullOrWhiteSpace(Sort) Then Sort &= "," & IDField
            Return PageIDs(Page, Size, Filter, Sort).Select(Function(i) i.ToString()).ToArray()
        End Function
    End Class

End Namespace
