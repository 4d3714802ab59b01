Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A browser session against the site that ./run test started (FAS_URL): it keeps the cookies and the
''' page's form fields, and posts them back the way the page's own form does.
''' </summary>
Public Class Site
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("FAS_URL"), "http://127.0.0.1:8080")
    Private ReadOnly Cookies As New CookieContainer
    Public Property Url As String
    Public Property Html As String = ""
    Public Property Bytes As Byte()
    Public Property ContentType As String

    Public Function [Get](path As String) As String
        Return Send(path, "GET", Nothing, Nothing)
    End Function

    ''' <summary>Posts the current page's form: its inputs as rendered, changed by the given values.</summary>
    Public Function Submit(values As IDictionary(Of String, String), Optional files As IDictionary(Of String, Tuple(Of String, String, Byte())) = Nothing) As String
        Dim fields = FormFields()
        For Each kv In values
            fields(kv.Key) = kv.Value
        Next
        Dim action = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
        Dim target = If(action = "", Url, New Uri(New Uri(Url), WebUtility.HtmlDecode(action)).ToString())
        Return Send(target, "POST", fields, files)
    End Function

    ''' <summary>The form's inputs (name and value) and each select's chosen option, as a browser would post them
    ''' (with the disabled ones too when asked).</summary>
    Public Function FormFields(Optional withDisabled As Boolean = False) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b(?:[^>""]|""[^""]*"")*>", RegexOptions.IgnoreCase)
            Dim tag = m.Value
            Dim type = Attr(tag, "type").ToLower()
            Dim name = Attr(tag, "name")
            If name = "" OrElse type = "submit" OrElse type = "button" OrElse type = "file" OrElse type = "image" OrElse (Disabled(tag) AndAlso Not withDisabled) Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(tag, "\bchecked\b", RegexOptions.IgnoreCase) Then Continue For
            fields(name) = WebUtility.HtmlDecode(Attr(tag, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr(Regex.Match(m.Value, "<select\b[^>]*>").Value, "name")
            If Disabled(Regex.Match(m.Value, "<select\b[^>]*>").Value) AndAlso Not withDisabled Then Continue For
            Dim sel = Regex.Match(m.Groups(1).Value, "<option[^>]*selected[^>]*>", RegexOptions.IgnoreCase)
            If Not sel.Success Then sel = Regex.Match(m.Groups(1).Value, "<option[^>]*>", RegexOptions.IgnoreCase)
            If name <> "" AndAlso sel.Success Then fields(name) = WebUtility.HtmlDecode(Attr(sel.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim name = Attr("<t " & m.Groups(1).Value & ">", "name")
            If name <> "" Then fields(name) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ChrW(13), ChrW(10)))
        Next
        Return fields
    End Function

    ''' <summary>Signs in through /UI_login.aspx and returns the page it lands on (the main menu).</summary>
    Public Function SignIn(usr As String, pwd As String) As String
        [Get]("/UI_login.aspx")
        Return Submit(New Dictionary(Of String, String) From {{"TXTUsrId", usr}, {"TXTPwd", pwd}, {"BtnSignIn", "Sign in"}})
    End Function

    ''' <summary>Signs in and opens the screen from the main menu by the text of its link.</summary>
    Public Function OpenFromMenu(menuName As String, Optional usr As String = "admin", Optional pwd As String = "admin123") As String
        SignIn(usr, pwd)
        Dim m = Regex.Match(Html, "<a href=""([^""]*)""[^>]*>" & Regex.Escape(WebUtility.HtmlEncode(menuName)) & "</a>")
        If Not m.Success Then Throw New InvalidOperationException("no menu row " & menuName & " in " & Html)
        Return [Get](WebUtility.HtmlDecode(m.Groups(1).Value))
    End Function

    ''' <summary>Clicks a toolbar button as FAS.js does: the action code in ToolTxt, then a postback by btnToolHidden.</summary>
    Public Function Toolbar(code As String, Optional values As IDictionary(Of String, String) = Nothing) As String
        Dim all As New Dictionary(Of String, String) From {{"PrevToolTxt", Field("ToolTxt")}, {"ToolTxt", code}}
        If values IsNot Nothing Then
            For Each kv In values
                all(kv.Key) = kv.Value
            Next
        End If
        Return PostBack("btnToolHidden", all)
    End Function

    ''' <summary>Adds a record on the open screen (Toolbar N, then C with the values) and returns the number its
    ''' "Record N saved" message gives; the test fails with the message when there is none.</summary>
    Public Function AddRecord(values As IDictionary(Of String, String)) As String
        Toolbar("N")
        Toolbar("C", values)
        Dim m = Regex.Match(Message(), "Record (\d+) saved")
        Assert.True(m.Success, Message())
        Return m.Groups(1).Value
    End Function

    ''' <summary>Clears the screen (Toolbar Z), then asks for the record by its key field with the action (M, V, U, G, D).</summary>
    Public Function OpenRecord(keyField As String, key As String, Optional action As String = "M") As String
        Toolbar("Z")
        Return Toolbar(action, New Dictionary(Of String, String) From {{keyField, key}})
    End Function

    ''' <summary>Types the key into the GetIt box and presses Enter (btnGetIt); where the answer is the script that opens
    ''' the screen in a window of its own (menu ScrType N), opens that address as the window does.</summary>
    Public Function GetIt(key As String) As String
        PostBack("btnGetIt", New Dictionary(Of String, String) From {{"txtGetIt", key}})
        Dim m = Regex.Match(Html, "openWindow\('([^']*)'\)")
        Return If(m.Success, [Get](Regex.Unescape(m.Groups(1).Value)), Html)
    End Function

    ''' <summary>Posts the form back as the given control's client click does (__doPostBack).</summary>
    Public Function PostBack(target As String, Optional values As IDictionary(Of String, String) = Nothing) As String
        Dim all As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", ""}}
        If values IsNot Nothing Then
            For Each kv In values
                all(kv.Key) = kv.Value
            Next
        End If
        Return Submit(all)
    End Function

    ''' <summary>The text of the message the page shows through FnDispMsg ("" when it shows none).</summary>
    Public Function Message() As String
        Dim m = Regex.Match(Html, "FnDispMsg\('((?:[^'\\]|\\.)*)'")
        If Not m.Success Then Return ""
        Dim xml = Regex.Unescape(m.Groups(1).Value)
        Dim v = Regex.Match(xml, "<MSGVALUE>(.*?)</MSGVALUE>", RegexOptions.Singleline)
        Return WebUtility.HtmlDecode(If(v.Success, v.Groups(1).Value, xml))
    End Function

    ''' <summary>The value a field of the page holds now.</summary>
    Public Function Field(name As String) As String
        Dim fields = FormFields(True)
        Return If(fields.ContainsKey(name), fields(name), Nothing)
    End Function

    ''' <summary>Whether a tag has the disabled attribute (a browser posts no disabled control).</summary>
    Private Shared Function Disabled(tag As String) As Boolean
        Return Regex.IsMatch(Regex.Replace(tag, """[^""]*""", ""), "\sdisabled\b", RegexOptions.IgnoreCase)
    End Function

    Public Shared Function Attr(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\b" & name & "\s*=\s*(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        If Not m.Success Then Return ""
        Return If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)
    End Function

    Private Function Send(path As String, method As String, fields As IDictionary(Of String, String), files As IDictionary(Of String, Tuple(Of String, String, Byte()))) As String
        Dim target = If(path.StartsWith("http"), path, BaseUrl & If(path.StartsWith("/"), "", "/") & path)
        Dim req = CType(WebRequest.Create(target), HttpWebRequest)
        req.Method = method
        req.CookieContainer = Cookies
        req.AllowAutoRedirect = True
        If fields IsNot Nothing Then
            Dim body As Byte()
            If files Is Nothing Then
                req.ContentType = "application/x-www-form-urlencoded"
                body = Encoding.UTF8.GetBytes(String.Join("&", fields.Select(Function(kv) WebUtility.UrlEncode(kv.Key) & "=" & WebUtility.UrlEncode(kv.Value))))
            Else
                Dim boundary = "----fas" & Guid.NewGuid().ToString("N")
                req.ContentType = "multipart/form-data; boundary=" & boundary
                Dim ms As New MemoryStream
                Dim w = Sub(s As String)
                            Dim b = Encoding.UTF8.GetBytes(s)
                            ms.Write(b, 0, b.Length)
                        End Sub
                For Each kv In fields
                    w("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """" & vbCrLf & vbCrLf & kv.Value & vbCrLf)
                Next
                For Each kv In files
                    w("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """; filename=""" & kv.Value.Item1 & """" & vbCrLf & "Content-Type: " & kv.Value.Item2 & vbCrLf & vbCrLf)
                    ms.Write(kv.Value.Item3, 0, kv.Value.Item3.Length)
                    w(vbCrLf)
                Next
                w("--" & boundary & "--" & vbCrLf)
                body = ms.ToArray()
            End If
            Using s = req.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using resp
            Url = resp.ResponseUri.ToString()
            ContentType = resp.ContentType
            Using ms As New MemoryStream
                resp.GetResponseStream().CopyTo(ms)
                Bytes = ms.ToArray()
            End Using
        End Using
        Html = Encoding.UTF8.GetString(Bytes)
        Return Html
    End Function
End Class
