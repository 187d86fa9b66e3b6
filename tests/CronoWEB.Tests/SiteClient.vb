Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A browser of the started site for the tests: keeps cookies, follows redirects, reads the form
''' fields of the page it is on and posts them back, with the controls' names found by their IDs.
''' </summary>
Public Class SiteClient
    Public Shared ReadOnly BaseUrl As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8080") & "/"
    Private ReadOnly _Cookies As New CookieContainer
    Public Property Url As String
    Public Property Html As String
    Public Property Body As Byte()
    Public Property ContentType As String
    Public ReadOnly Fields As New Dictionary(Of String, String)

    Private Function Send(ByVal Address As String, ByVal Form As String) As String
        Dim req = CType(WebRequest.Create(New Uri(New Uri(If(Url, BaseUrl)), Address)), HttpWebRequest)
        req.CookieContainer = _Cookies
        If Form IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim data = Encoding.UTF8.GetBytes(Form)
            Using s = req.GetRequestStream() : s.Write(data, 0, data.Length) : End Using
        End If
        Using resp = CType(req.GetResponse(), HttpWebResponse), ms As New MemoryStream
            resp.GetResponseStream().CopyTo(ms)
            Url = resp.ResponseUri.ToString()
            Body = ms.ToArray()
            ContentType = resp.ContentType
        End Using
        Html = Encoding.UTF8.GetString(Body)
        Fields.Clear()
        For Each m As Match In Regex.Matches(Html, "<(input|select|textarea)\b(?:[^>""']|""[^""]*""|'[^']*')*>(?:(?<=<select[^>]*>)(.*?)</select>|(?<=<textarea[^>]*>)(.*?)</textarea>)?", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim tag = m.Value, name = Attr(tag, "name")
            If name Is Nothing Then Continue For
            Select Case m.Groups(1).Value.ToLower() & ":" & If(Attr(tag, "type"), "").ToLower()
                Case "input:submit", "input:button", "input:image", "input:file"
                Case "input:checkbox", "input:radio"
                    If Regex.IsMatch(tag, "\schecked", RegexOptions.IgnoreCase) Then Fields(name) = If(Attr(tag, "value"), "on")
                Case Else
                    If m.Groups(1).Value.ToLower() = "select" Then
                        Dim opt = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*>", RegexOptions.IgnoreCase)
                        If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option[^>]*>", RegexOptions.IgnoreCase)
                        Fields(name) = If(opt.Success, If(Attr(opt.Value, "value"), ""), "")
                    ElseIf m.Groups(1).Value.ToLower() = "textarea" Then
                        Fields(name) = WebUtility.HtmlDecode(m.Groups(3).Value)
                    Else
                        Fields(name) = If(Attr(tag, "value"), "")
                    End If
            End Select
        Next
        Return Html
    End Function

    Private Shared Function Attr(ByVal Tag As String, ByVal Name As String) As String
        Dim m = Regex.Match(Tag, "\s" & Name & "\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(2).Value & m.Groups(3).Value), Nothing)
    End Function

    Public Function [Get](ByVal Address As String) As String
        Return Send(Address, Nothing)
    End Function

    ''' <summary>The posted name of the control whose ID is Id (the last part of its name).</summary>
    Public Function ControlName(ByVal Id As String) As String
        Dim names = Regex.Matches(Html, "\sname=""([^""]*\$)?" & Regex.Escape(Id) & """").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & Id)
        Return If(names.FirstOrDefault(), Id)
    End Function

    ''' <summary>
    ''' Posts the page's form back with the given values, by control ID ("txtUserName") or by full
    ''' name ("__EVENTTARGET"); Nothing removes a field (an unchecked box); values joined by NullChar post that name once each.
    ''' </summary>
    Public Function Post(ParamArray Values() As String) As String
        Dim form As New Dictionary(Of String, String)(Fields)
        For i As Integer = 0 To Values.Length - 1 Step 2
            Dim name = If(Values(i).StartsWith("__") OrElse Values(i).Contains("$"), Values(i), ControlName(Values(i)))
            If Values(i + 1) Is Nothing Then form.Remove(name) Else form(name) = Values(i + 1)
        Next
        Dim action = Regex.Match(Html, "<form[^>]*\saction=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
        Return Send(WebUtility.HtmlDecode(action), String.Join("&", form.SelectMany(Function(kv) kv.Value.Split(ControlChars.NullChar).Select(Function(v) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(v)))))
    End Function

    ''' <summary>Posts back as a click on the control whose ID is Id, with the given values.</summary>
    Public Function Click(ByVal Id As String, ParamArray Values() As String) As String
        Return Post({"__EVENTTARGET", ControlName(Id), "__EVENTARGUMENT", ""}.Concat(Values).ToArray())
    End Function

    ''' <summary>Forgets the session cookie, as when the session has timed out on the server.</summary>
    Public Sub EndSession()
        _Cookies.GetCookies(New Uri(BaseUrl))("ASP.NET_SessionId").Expired = True
    End Sub

    Public Shared Function LoggedIn(ByVal User As String, ByVal Password As String) As SiteClient
        Dim c As New SiteClient
        c.Get("Login.aspx")
        c.Click("rbConferma", "txtUserName", User, "txtUserPwd", Password)
        Return c
    End Function
End Class
