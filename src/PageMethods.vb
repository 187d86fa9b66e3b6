''' <summary>
''' Serves pages lookups backed by Session and Application state. Each getter checks its key first
''' and, when the key is missing, loads from the database through My.Settings.DBParams and stores
''' the result for later calls. User data chains: language and IDPVVisioneDati fall back to
''' GetUtente, which loads by GetIDUtente. Configuration and StringID are shared through
''' Application, while strings, user and InfoComuni are per session. The instance fields also cache
''' LocStrings and Configurazioni, so once they are set, later changes in state are not seen by that
''' instance.
''' </summary>
Friend Class PageMethods
    ''' <summary>
    ''' "IDUtente", "Utente" and "LocStrings" match the literal keys the login page writes, so
    ''' renaming a key means changing both places.
    ''' </summary>
    Friend Const Key_IDUtente As String = "IDUtente"
    Friend Const Key_Utente As String = "Utente"
    Friend Const Key_LinguaUtente As String = "LinguaUtente"
    Friend Const Key_IDPVVisioneDati As String = "IDPVVisioneDati"
    Friend Const Key_Configurazioni As String = "Configurazioni"
    Friend Const Key_LocStrings As String = "LocStrings"
    Friend Const Key_InfoComuni As String = "InfoComuni"

    Private _Configurations As TPPosConfigurazioni.Configurazioni
    Private _LocStrings As TPBase.LocStrings
    Private _InfoComuni As TPBase.InfoComuni

    ''' <summary>
    ''' True whenever no user ID is in session, which covers expiry and also the time before login,
    ''' since login clears the session and sets the ID only on success.
    ''' </summary>
    Friend Function CheckSessionTimeout(ByVal Session As Web.SessionState.HttpSessionState) As Boolean
        If Session(Key_IDUtente) Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Function GetIDUtente(ByVal Session As Web.SessionState.HttpSessionState) As Integer
        ' -1 is returned when the session holds no ID.
        Dim IDUtente As Integer = -1
        If Not Session(Key_IDUtente) Is Nothing Then IDUtente = Session(Key_IDUtente)
        Return IDUtente
    End Function

    ''' <summary>
    ''' Loads the user by the session ID only when no user object is cached, then caches it for the
    ''' rest of the session.
    ''' </summary>
    Friend Function GetUtente(ByVal Session As Web.SessionState.HttpSessionState) As TPPosConfigurazioni.Utenti.Utente
        If Session(Key_Utente) Is Nothing Then
            Using oUtenti As New TPPosConfigurazioni.Utenti(My.Settings.DBParams)
                GetUtente = oUtenti.GetItem(GetIDUtente(Session))
                Session.Item(Key_Utente) = GetUtente
            End Using
        Else
            Return CType(Session.Item(Key_Utente), TPPosConfigurazioni.Utenti.Utente)
        End If
    End Function

    ''' <summary>
    ''' Caches the language under its own key, so later calls do not touch the user object.
    ''' </summary>
    Friend Function GetLinguaUtente(ByVal Session As Web.SessionState.HttpSessionState) As TPBase.Enumerati.CodLingua
        If Session(Key_LinguaUtente) Is Nothing Then
            GetLinguaUtente = GetUtente(Session).Lingua
            Session.Item(Key_LinguaUtente) = GetLinguaUtente
        Else
            Return Session.Item(Key_LinguaUtente)
        End If
    End Function

    Friend Function GetIDPVVisioneDati(ByVal Session As Web.SessionState.HttpSessionState) As String()
        If Session(Key_IDPVVisioneDati) Is Nothing Then
            GetIDPVVisioneDati = GetUtente(Session).IDPVVisioneDati
            Session.Item(Key_IDPVVisioneDati) = GetIDPVVisioneDati
        Else
            Return CType(Session.Item(Key_IDPVVisioneDati), String())
        End If
    End Function

    ''' <summary>
    ''' After the field is set, Application is not read again. The first caller creates the object
    ''' and publishes it to every session.
    ''' </summary>
    Public Function GetConfigurazioni(ByVal Application As Web.HttpApplicationState) As TPPosConfigurazioni.Configurazioni

        If _Configurations Is Nothing Then
            If Application.Item(Key_Configurazioni) Is Nothing Then
                _Configurations = New TPPosConfigurazioni.Configurazioni(My.Settings.DBParams)
                Application.Item(Key_Configurazioni) = _Configurations
            Else
                _Configurations = CType(Application.Item(Key_Configurazioni), TPPosConfigurazioni.Configurazioni)
            End If
        End If
        Return _Configurations
    End Function

    ''' <summary>
    ''' Lingua is used only when a new source is created; if the session already holds one, that
    ''' source's language wins. Line breaks come back as "&lt;br /&gt;", unlike the login page,
    ''' which passes Nothing.
    ''' </summary>
    Public Function GetLocString(ByVal Codice As Integer, ByVal Lingua As TPBase.Enumerati.CodLingua, ByVal Session As Web.SessionState.HttpSessionState) As String

        If _LocStrings Is Nothing Then
            If Session(Key_LocStrings) Is Nothing Then
                _LocStrings = New TPBase.LocStrings(My.Settings.DBParams, Lingua)
                Session(Key_LocStrings) = _LocStrings
            Else
                _LocStrings = CType(Session(Key_LocStrings), TPBase.LocStrings)
            End If
        End If

        Return _LocStrings.GetText(Codice, "<br />")
    End Function

    ''' <summary>
    ''' Takes the language from the logged-in user through GetLinguaUtente.
    ''' </summary>
    Public Function GetLocString(ByVal Codice As Integer, ByVal Session As Web.SessionState.HttpSessionState) As String
        Return GetLocString(Codice, GetLinguaUtente(Session), Session)
    End Function

    Public Function GetLocStringWidth(ByVal Codice As Integer, ByVal Lingua As TPBase.Enumerati.CodLingua, ByVal Session As Web.SessionState.HttpSessionState) As Short

        If _LocStrings Is Nothing Then
            If Session(Key_LocStrings) Is Nothing Then
                _LocStrings = New TPBase.LocStrings(My.Settings.DBParams, Lingua)
                Session(Key_LocStrings) = _LocStrings
            Else
                _LocStrings = CType(Session(Key_LocStrings), TPBase.LocStrings)
            End If
        End If

        Return _LocStrings.GetTextWidth(Codice)
    End Function

    ''' <summary>
    ''' Reads the Coding_ID binary web setting once and caches it in Application under "StringID"
    ''' for all sessions.
    ''' </summary>
    Public Function GetStringID(ByVal Application As Web.HttpApplicationState) As String

        Dim StringID As String = String.Empty
        If Application.Item("StringID") Is Nothing Then
            'Crono 4046 4587
            StringID = GetConfigurazioni(Application).GetConfValBinary(TPPosConfigurazioni.Configurazioni.TipoConf.Web, TPPosConfigurazioni.Configurazioni.Web.Coding_ID)
            Application.Item("StringID") = StringID
        Else
            StringID = Application.Item("StringID").ToString
        End If
        Return StringID
    End Function

    ''' <summary>
    ''' Unlike the other getters, this one checks Session on every call. Lingua only matters when
    ''' the entry is first created.
    ''' </summary>
    Public Function InfoComuni(ByVal Lingua As TPBase.Enumerati.CodLingua, ByVal Session As Web.SessionState.HttpSessionState) As TPBase.InfoComuni
        If Session(Key_InfoComuni) Is Nothing Then
            _InfoComuni = New TPBase.InfoComuni(My.Settings.DBParams, Lingua)
            Session(Key_InfoComuni) = _InfoComuni
        Else
            _InfoComuni = CType(Session(Key_InfoComuni), TPBase.InfoComuni)
        End If
        Return _InfoComuni
    End Function
End Class
