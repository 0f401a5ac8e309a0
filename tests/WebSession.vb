Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the running site as a browser would: keeps the cookies, reads the form's fields
''' (the hidden Web Forms fields among them) and posts back with __EVENTTARGET or a button's name.
''' </summary>
Public Class WebSession
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("FV_URL"), "http://127.0.0.1:8080/")

    Private ReadOnly _client As HttpClient
    Public Property Url As Uri
    Public Property Html As String = ""
    Public Property Status As HttpStatusCode
    Public Property Location As String
    Public Property Body As Byte()

    ''' <summary>Form fields from name/value pairs: Fields("a", "1", "b", "2").</summary>
    Public Shared Function Fields(ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 1 Step 2 : d(pairs(i)) = pairs(i + 1) : Next
        Return d
    End Function

    Public Sub New()
        _client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}) With {.Timeout = TimeSpan.FromMinutes(3)}
    End Sub

    ''' <summary>Logs in through login.aspx and returns the page it lands on.</summary>
    Public Function LogIn(cedula As String, clave As String) As String
        [Get]("/login.aspx")
        Return PostBack("btn_loginID", New Dictionary(Of String, String) From {{"inpcedulaID", cedula}, {"inppassID", clave}})
    End Function

    ''' <summary>GET a page (relative to the site root or to the current page) and follow redirects.</summary>
    Public Function [Get](path As String) As String
        Return Send(HttpMethod.Get, Resolve(path), Nothing)
    End Function

    ''' <summary>Posts the current form back: its own fields, then the given ones, with __EVENTTARGET.</summary>
    Public Function PostBack(target As String, Optional fields As IDictionary(Of String, String) = Nothing, Optional files As IDictionary(Of String, String) = Nothing) As String
        Dim form = FormFields()
        If fields IsNot Nothing Then
            For Each kv In fields : form(kv.Key) = kv.Value : Next
        End If
        form("__EVENTTARGET") = If(target, "")
        If Not form.ContainsKey("__EVENTARGUMENT") Then form("__EVENTARGUMENT") = ""
        Dim action = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
        Dim content As HttpContent
        If files Is Nothing Then
            content = New FormUrlEncodedContent(form)
        Else
            Dim multi As New MultipartFormDataContent()
            For Each kv In form : multi.Add(New StringContent(kv.Value), kv.Key) : Next
            For Each kv In files
                Dim part As New ByteArrayContent(If(kv.Value Is Nothing, New Byte() {}, Text.Encoding.UTF8.GetBytes(kv.Value)))
                part.Headers.ContentType = New Headers.MediaTypeHeaderValue(If(kv.Value Is Nothing, "application/octet-stream", "text/plain"))
                ' A browser sends filename="" when no file is chosen.
                part.Headers.ContentDisposition = New Headers.ContentDispositionHeaderValue("form-data") With {.Name = """" & kv.Key.Split("|"c)(0) & """", .FileName = """" & kv.Key.Split("|"c)(1) & """"}
                multi.Add(part)
            Next
            content = multi
        End If
        Return Send(HttpMethod.Post, Resolve(WebUtility.HtmlDecode(action)), content)
    End Function

    ''' <summary>Clicks a submit button (asp:Button): posts the form with that button's name.</summary>
    Public Function Click(buttonName As String, Optional fields As IDictionary(Of String, String) = Nothing) As String
        Dim all As New Dictionary(Of String, String)
        If fields IsNot Nothing Then
            For Each kv In fields : all(kv.Key) = kv.Value : Next
        End If
        all(buttonName) = Regex.Match(Html, "name=""" & Regex.Escape(buttonName) & """[^>]*value=""([^""]*)""").Groups(1).Value
        Return PostBack("", all)
    End Function

    ''' <summary>The fields a browser would post: inputs with their values, checked boxes, selected options, text areas.</summary>
    Public Function FormFields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim tag = m.Value
            Dim name = Attr(tag, "name")
            Dim type = Attr(tag, "type").ToLowerInvariant()
            If name = "" OrElse type = "submit" OrElse type = "button" OrElse type = "image" OrElse type = "file" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "\bchecked\b") Then Continue For
            form(name) = If(type = "checkbox" AndAlso Attr(tag, "value") = "", "on", WebUtility.HtmlDecode(Attr(tag, "value")))
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr(m.Groups(1).Value, "name")
            Dim options = Regex.Matches(m.Groups(2).Value, "<option\b([^>]*)>", RegexOptions.IgnoreCase)
            If name = "" OrElse options.Count = 0 Then Continue For
            Dim chosen = options(0)
            For Each o As Match In options
                If Regex.IsMatch(o.Groups(1).Value, "\bselected\b") Then chosen = o
            Next
            form(name) = WebUtility.HtmlDecode(Attr(chosen.Groups(1).Value, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr(m.Groups(1).Value, "name")
            If name <> "" Then form(name) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        Return form
    End Function

    ''' <summary>The name attribute of the element whose id is given (for nested controls of grids).</summary>
    Public Function NameOf_(id As String) As String
        Dim tag = Regex.Match(Html, "<\w+\b[^>]*\bid=""" & Regex.Escape(id) & """[^>]*>").Value
        Return Attr(tag, "name")
    End Function

    ''' <summary>The text inside the element whose id is given, tags stripped.</summary>
    Public Function TextOf(id As String) As String
        Dim m = Regex.Match(Html, "<(\w+)\b[^>]*\bid=""" & Regex.Escape(id) & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return If(m.Success, WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]+>", "")).Trim(), Nothing)
    End Function

    ''' <summary>The value attribute of the input whose id is given.</summary>
    Public Function ValueOf(id As String) As String
        Dim tag = Regex.Match(Html, "<input\b[^>]*\bid=""" & Regex.Escape(id) & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Attr(tag, "value"))
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        Return Regex.Match(tag, "\b" & name & "=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
    End Function

    Private Function Resolve(path As String) As Uri
        Return New Uri(If(Url, New Uri(BaseUrl)), path)
    End Function

    Private Function Send(method As HttpMethod, target As Uri, content As HttpContent) As String
        Dim response = _client.Send(New HttpRequestMessage(method, target) With {.Content = content})
        Url = target
        Status = response.StatusCode
        Location = If(response.Headers.Location Is Nothing, Nothing, response.Headers.Location.OriginalString)
        Body = response.Content.ReadAsByteArrayAsync().Result
        Html = Text.Encoding.UTF8.GetString(Body)
        If CInt(Status) >= 300 AndAlso CInt(Status) < 400 AndAlso Location IsNot Nothing Then
            Return Send(HttpMethod.Get, New Uri(target, Location), Nothing)
        End If
        Return Html
    End Function
End Class
