Imports System.Web
Imports System.Web.Security

Public Class Login
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the user being authenticated; AuthenticateUser fills it, and rbConferma_Click then
    ''' reads it in the same request to build the ticket and session entries.
    ''' </summary>
    Dim _Utente As TPPosConfigurazioni.Utenti.Utente = Nothing
    ''' <summary>
    ''' Per-request cache of the localized string source, filled lazily from Session by GetLocString
    ''' and GetLocStringWidth.
    ''' </summary>
    Private _LocStrings As TPBase.LocStrings

    ''' <summary>
    ''' Resolves the string source in order: the field, then Session("LocStrings"), and otherwise a
    ''' new one stored in Session. The language of a new one comes from the browser's first
    ''' preferred language, e.g. "it-IT" gives Italian and "en-US" gives English; with no language
    ''' header it stays Italian.
    ''' </summary>
    Private Function GetLocString(ByVal Codice As Integer) As String
        If _LocStrings Is Nothing Then
            If Session("LocStrings") Is Nothing Then
                Dim lingua As TPBase.Enumerati.CodLingua = TPBase.Enumerati.CodLingua.Italiano
                If HttpContext.Current.Request.UserLanguages IsNot Nothing Then
                    ' Only the first entry is checked, and ToUpper makes the "IT" test
                    ' case-insensitive.
                    If Not HttpContext.Current.Request.UserLanguages(0).ToUpper.StartsWith("IT") Then
                        lingua = TPBase.Enumerati.CodLingua.Inglese
                    End If
                End If
                _LocStrings = New TPBase.LocStrings(My.Settings.DBParams, lingua)
                Session("LocStrings") = _LocStrings
            Else
                _LocStrings = CType(Session("LocStrings"), TPBase.LocStrings)
            End If
        End If
        Return _LocStrings.GetText(Codice, Nothing)
    End Function

    ''' <summary>
    ''' Repeats GetLocString's lookup so that widths and texts come from the same string source; the
    ''' dialog sizing uses these widths.
    ''' </summary>
    Private Function GetLocStringWidth(ByVal Codice As Integer) As Short

        If _LocStrings Is Nothing Then
            If Session("LocStrings") Is Nothing Then
                Dim lingua As TPBase.Enumerati.CodLingua = TPBase.Enumerati.CodLingua.Italiano
                If HttpContext.Current.Request.UserLanguages IsNot Nothing Then
                    If Not HttpContext.Current.Request.UserLanguages(0).ToUpper.StartsWith("IT") Then
                        lingua = TPBase.Enumerati.CodLingua.Inglese
                    End If
                End If
                _LocStrings = New TPBase.LocStrings(My.Settings.DBParams, lingua)
                Session("LocStrings") = _LocStrings
            Else
                _LocStrings = CType(Session("LocStrings"), TPBase.LocStrings)
            End If
        End If

        Return _LocStrings.GetTextWidth(Codice)
    End Function

    ''' <summary>
    ''' Returns True only when the trimmed name maps to a user ID and the stored password equals the
    ''' trimmed input. On a mismatch it shows the error dialog. On an exception it only logs and
    ''' returns False, with no dialog shown.
    ''' </summary>
    Private Function AuthenticateUser() As Boolean
        AuthenticateUser = False
        Session.Item("NDCLog") = String.Empty
        Try
            Using oUtenti As New TPPosConfigurazioni.Utenti(My.Settings.DBParams)
                _Utente.SetDefault()
                _Utente.ID = oUtenti.GetItemID(txtUserName.Text.Trim)
                ' GetItemID signals an unknown name with -1.
                If _Utente.ID.Equals(-1) Then
                    lblDlgMsg.Text = GetLocString(20000001)
                    imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                    ' Dialog width is the text width plus 60, e.g. a text width of 240 gives 300.
                    rwDlgMsg.Width = 60 + GetLocStringWidth(20000001)
                    rwDlgMsg.Height = 130
                    rwDlgMsg.VisibleOnPageLoad = True
                    Exit Function
                Else
                    ' Reloads the full record by ID so that the password and Lingua can be read.
                    _Utente = oUtenti.GetItem(_Utente.ID)
                    If _Utente.Password.Equals(txtUserPwd.Text.Trim) Then
                        Application.Item("LocStrings") = Nothing
                        AuthenticateUser = True
                    Else
                        ' Reuses the unknown-user text, so the dialog does not reveal which check
                        ' failed.
                        lblDlgMsg.Text = GetLocString(20000001)
                        imgDlgMsg.ImageUrl = "~/Images/Dialogs/Error48.png"
                        rwDlgMsg.Width = 60 + GetLocStringWidth(20000001)
                        rwDlgMsg.Height = 130
                        rwDlgMsg.VisibleOnPageLoad = True
                    End If
                End If
            End Using
        Catch ex As Exception
            AuthenticateUser = False
            TPCommon.Log.WriteLog(TPCommon.Log.LevelType.Error, TPCommon.Log.LoggerType.Web, Nothing, ex, Nothing)
        End Try
    End Function

    Protected Sub rbConferma_Click(sender As Object, e As EventArgs) Handles rbConferma.Click
        ' Clearing the session drops the cached string source, so on this postback any error text
        ' is rebuilt from the browser language.
        Session.Clear()
        If AuthenticateUser() Then
            ' The ticket's user data is "ID|language", e.g. user 42 under an Italian culture gives
            ' "42|it".
            Dim AuthenticationToken As String = String.Concat(_Utente.ID.ToString, "|", Threading.Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName)
            ' Ticket version 1, valid for 24 hours from now, and not persistent.
            Dim EncriptedCookie As String = FormsAuthentication.Encrypt(New FormsAuthenticationTicket(1, txtUserName.Text.Trim, Now, Now.AddHours(24), False, AuthenticationToken))

            Session.Item("IDUtente") = _Utente.ID
            Session.Item("Utente") = _Utente
            ' Replaces the string source with the user's profile language, so pages after login
            ' ignore the browser language.
            Session.Item("LocStrings") = New TPBase.LocStrings(My.Settings.DBParams, _Utente.Lingua)
            Response.Cookies.Add(New HttpCookie(FormsAuthentication.FormsCookieName, EncriptedCookie))
            ' Passing False for endResponse lets the request finish normally instead of ending it
            ' at this line.
            Response.Redirect(FormsAuthentication.GetRedirectUrl(txtUserName.Text.Trim, False), False)
        End If
    End Sub

    Private Sub InitUI()
        txtUserName.Label = GetLocString(10000001)
        txtUserPwd.Label = GetLocString(10000002)
        rbConferma.Text = GetLocString(10000003)
        lblWaitMsg.Text = GetLocString(20000002)
    End Sub

    ''' <summary>
    ''' Runs only on the first request, not on postbacks such as the confirm click.
    ''' </summary>
    Private Sub Login_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            'Inizializza dati login
            InitUI()
            _Utente.SetDefault()
            txtUserName.Focus()
        End If
    End Sub

End Class
