Imports System.Web.UI
''' <summary>
''' Classe contenente gruppi di metodi special purpose di utilità condivisi da più pagine/Operatori diversi
''' </summary>
Public Class MetodiAccessori

    ''' <summary>
    ''' Does nothing for a blank message or for a key already registered, so the first alert per key
    ''' wins. Backslashes are escaped before quotes so that the added escapes are not doubled, e.g.
    ''' It's becomes It\'s. Line breaks become spaces, and "&lt;/" is split so the text cannot close
    ''' the script tag.
    ''' </summary>
    Public Sub Show_Alert(ByVal Page As Page, ByVal strMsg As String, Optional ByVal strKeyScript As String = "Msg")
        If Not String.IsNullOrWhiteSpace(strMsg) Then
            If Page.ClientScript.IsStartupScriptRegistered(strKeyScript) Then
                Return
            End If
            'Validazione parametro strMsg
            For Each C As Char In New Char() {"\", "'", """"}
                strMsg = strMsg.Replace(C, "\" & C)
            Next

            strMsg = strMsg.Replace(vbNewLine, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("</", "<\/").Trim

            Page.ClientScript.RegisterStartupScript(Page.GetType(), strKeyScript, String.Format("<script type=text/javascript> alert('{0}'); </SCRIPT>", strMsg))
        End If
    End Sub

    Public Sub OpenWindows(ByVal Page As Page, ByVal RelativeURL As String)
        Dim strScript As String
        strScript = String.Format("<script type = 'text/javascript'> window.open('{0}');</script>", Page.ResolveUrl(RelativeURL))
        ' Uses the fixed key "script", so a second call on the same page is ignored by
        ' ClientScript.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "script", strScript)

    End Sub


End Class
