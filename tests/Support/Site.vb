' Test helper: one browser session on the started site (cookies, an MSIE user agent, Web Forms postbacks).
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Collections.Generic

''' <summary>
''' One instance is one browser session: Cookies carries whatever the site sets from one request to
''' the next, and Html and Url keep the last response, which Post, Click, PostBack and
''' PostBackTarget all read. A Get or a post must therefore come before any of those calls.
''' </summary>
Public Class Site
    ''' <summary>
    ''' Read once, when the type is first used. Send puts this in front of every page address that
    ''' does not start with "http".
    ''' </summary>
    Public Shared ReadOnly Root As String = "http://127.0.0.1:" & Environment.GetEnvironmentVariable("WEB_PORT") & "/"
    Public UserAgent As String = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1)"
    Public Cookies As New CookieContainer()
    ''' <summary>The last page's text and address.</summary>
    Public Html As String
    ''' <summary>
    ''' The address that actually answered, after any redirects. Post resolves the form's action
    ''' against it.
    ''' </summary>
    Public Url As String

    ''' <summary>
    ''' A Nothing body makes Send issue a GET. Redirects are followed, so Html and Url end on the
    ''' final page.
    ''' </summary>
    Public Function [Get](ByVal page As String) As String
        Return Send(page, Nothing)
    End Function

    ''' <summary>Posts the last page's form back: its inputs as they are, changed by the fields given (name, value, ...).</summary>
    Public Function Post(ParamArray ByVal fields() As String) As String
        ' Later sources overwrite earlier ones under the same name: inputs first, then selects,
        ' then textareas, and the caller's pairs last.
        Dim values As New Dictionary(Of String, String)
        ' The markup is scanned with regular expressions rather than parsed, and Attr only sees
        ' double-quoted attributes.
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attr(m.Value, "name"), type = Attr(m.Value, "type").ToLower()
            ' Buttons are left out, so only the one that Click adds is posted, as a browser sends
            ' only the button that was pressed.
            If name Is Nothing OrElse type = "submit" OrElse type = "button" OrElse type = "image" Then Continue For
            ' Unchecked boxes and radios are not sent. The test is a substring search, so
            ' "checked" anywhere in the tag counts.
            If (type = "checkbox" OrElse type = "radio") AndAlso m.Value.ToLower().IndexOf("checked") < 0 Then Continue For
            ' A value is HTML-decoded. With no value attribute, a checked box or radio posts "on"
            ' and any other input posts "". For example, <input type="checkbox" name="c" checked>
            ' gives c=on.
            values(name) = If(WebUtility.HtmlDecode(Attr(m.Value, "value")), If(type = "checkbox" OrElse type = "radio", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' There are two alternatives because "selected" may come before or after "value". Only
            ' the alternative that matched captures anything, so concatenating both groups yields
            ' the one value.
            Dim sel = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*value=""([^""]*)""|<option[^>]*value=""([^""]*)""[^>]*selected", RegexOptions.IgnoreCase)
            Dim first = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""", RegexOptions.IgnoreCase)
            ' With no selected option, the first option's value is used. With no options at all,
            ' the value is "".
            values(m.Groups(1).Value) = WebUtility.HtmlDecode(If(sel.Success, sel.Groups(1).Value & sel.Groups(2).Value, first.Groups(1).Value))
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            values(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' The pairs are read in steps of two, and a trailing odd item is ignored. A Nothing value
        ' drops the field, so Post("a", "1", "b", Nothing) sets a=1 and removes b.
        For i As Integer = 0 To fields.Length - 2 Step 2
            If fields(i + 1) Is Nothing Then values.Remove(fields(i)) Else values(fields(i)) = fields(i + 1)
        Next
        Dim body As New Text.StringBuilder()
        For Each kv In values
            If body.Length > 0 Then body.Append("&")
            body.Append(Uri.EscapeDataString(kv.Key)).Append("=").Append(Uri.EscapeDataString(kv.Value))
        Next
        ' The action comes from the first <form> tag. It is decoded (&amp;) and then resolved
        ' against Url, so a relative "./x.aspx?y=1" works.
        Dim action = Attr(Regex.Match(Html, "<form[^>]*>", RegexOptions.IgnoreCase).Value, "action")
        Return Send(New Uri(New Uri(Url), WebUtility.HtmlDecode(action)).ToString(), body.ToString())
    End Function

    ''' <summary>Clicks a submit button of the last page.</summary>
    Public Function Click(ByVal button As String, ParamArray ByVal fields() As String) As String
        Dim all As New List(Of String)(fields)
        ' Appended last, the button's name overrides any field of the same name, and the server
        ' sees it among the posted values.
        all.Add(button) : all.Add("x")
        Return Post(all.ToArray())
    End Function

    ''' <summary>Signs in on main.aspx with the user's name and password.</summary>
    Public Function SignIn(ByVal name As String, ByVal password As String) As String
        ' The page is fetched first so that Post has the sign-in form's hidden fields to send
        ' back.
        [Get]("main.aspx")
        Return Click("BtLogin", "TxLoginName", name, "TxLoginPsw", password)
    End Function

    ''' <summary>The first __doPostBack target of the last page that matches the pattern.</summary>
    Public Function PostBackTarget(ByVal pattern As String) As String
        ' The pattern goes into the regex unescaped. The quotes may be plain or encoded as &#39;,
        ' and the result is "" when nothing matches.
        Return Regex.Match(Html, "__doPostBack\((?:'|&#39;)(" & pattern & ")(?:'|&#39;)").Groups(1).Value
    End Function

    ''' <summary>The fields (name, value, ...) with the values of the names in changes (name, value, ...) replaced.</summary>
    Public Shared Function Changed(ByVal fields() As String, ByVal ParamArray changes() As String) As String()
        Dim f As New List(Of String)(fields)
        For i = 0 To changes.Length - 2 Step 2
            ' Each change overwrites the item that follows its name. For example, Changed({"NPP",
            ' "1", "NUved", "U-1"}, "NPP", "2") gives {"NPP", "2", "NUved", "U-1"}.
            f(f.IndexOf(changes(i)) + 1) = changes(i + 1)
        Next
        Return f.ToArray()
    End Function

    ''' <summary>Raises a server event the way __doPostBack does (link buttons, grid pages, auto-postback lists).</summary>
    Public Function PostBack(ByVal target As String, ByVal argument As String, ParamArray ByVal fields() As String) As String
        Dim all As New List(Of String)(fields)
        ' These are added after the caller's fields, so they take precedence, and Post carries
        ' them in the page's form like the script-driven submit.
        all.AddRange({"__EVENTTARGET", target, "__EVENTARGUMENT", argument})
        Return Post(all.ToArray())
    End Function

    Private Function Send(ByVal page As String, ByVal body As String) As String
        Dim address As String = If(page.StartsWith("http"), page, Root & page)
        ' At most six requests are made. If every one of them redirects, the last redirect's body
        ' is returned.
        For hop As Integer = 0 To 5
            Dim req = CType(WebRequest.Create(address), HttpWebRequest)
            ' All hops share one container, so a cookie set by a redirect response goes out on the
            ' next hop.
            req.CookieContainer = Cookies
            req.UserAgent = UserAgent
            ' Redirects are followed by hand so that each hop updates Url and the POST turns into
            ' a GET.
            req.AllowAutoRedirect = False
            If body IsNot Nothing Then
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded"
                Dim bytes = Text.Encoding.UTF8.GetBytes(body)
                Using s = req.GetRequestStream() : s.Write(bytes, 0, bytes.Length) : End Using
            End If
            Dim resp As HttpWebResponse
            Try
                resp = CType(req.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = CType(ex.Response, HttpWebResponse)
            End Try
            Using resp
                Using r As New IO.StreamReader(resp.GetResponseStream(), Text.Encoding.UTF8)
                    Html = r.ReadToEnd()
                End Using
                Url = address
                If CInt(resp.StatusCode) >= 300 AndAlso CInt(resp.StatusCode) < 400 Then
                    address = New Uri(New Uri(address), resp.Headers("Location")).ToString()
                    ' After a redirect the body is cleared, so the next hop is a GET, as a browser
                    ' does after a 302.
                    body = Nothing
                Else
                    Return Html
                End If
            End Using
        Next
        Return Html
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m = Regex.Match(tag, "\b" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function
End Class
