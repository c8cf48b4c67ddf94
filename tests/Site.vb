Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.Script.Serialization

''' <summary>
''' A browser-like client of the started site (SITE_URL, default http://127.0.0.1:8080): it keeps
''' the session cookie, posts the page's form back with its hidden fields, and calls its web methods.
''' </summary>
Public Class Site
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const PagePath As String = "/OP/VisitClosePendingList.aspx"
    Public Shared ReadOnly Today As String = Date.Today.ToString("dd/MM/yyyy")

    Private ReadOnly _Cookies As New CookieContainer
    Public LastHtml As String = ""
    Public LastLocation As String

    ''' <summary>Signs in through the sign-in stand-in and opens the list.</summary>
    Public Shared Function SignIn(ByVal userCode As String) As Site
        Dim s As New Site
        s.Send("/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(PagePath), "UserCode=" & userCode, "application/x-www-form-urlencoded")
        s.Send(PagePath, Nothing, Nothing)
        Return s
    End Function

    Public Function Send(ByVal path As String, ByVal body As String, ByVal contentType As String) As String
        Dim req As HttpWebRequest = CType(WebRequest.Create(BaseUrl & path), HttpWebRequest)
        req.CookieContainer = _Cookies
        req.AllowAutoRedirect = False
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = contentType
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            req.GetRequestStream().Write(bytes, 0, bytes.Length)
        End If
        Using resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
            LastLocation = resp.Headers("Location")
            Using reader As New StreamReader(resp.GetResponseStream())
                LastHtml = reader.ReadToEnd()
            End Using
        End Using
        Return LastHtml
    End Function

    ''' <summary>
    ''' Posts the last page back as the browser would: its hidden and text fields, changed by
    ''' the given values, with eventTarget as __EVENTTARGET (or a button name with its value).
    ''' </summary>
    Public Function PostBack(ByVal values As NameValueCollection) As String
        Dim form As New NameValueCollection
        For Each m As Match In Regex.Matches(LastHtml, "<input[^>]*?type=""(?:hidden|text)""[^>]*>")
            If m.Value.Contains("disabled=") Then Continue For
            Dim name As Match = Regex.Match(m.Value, "name=""([^""]+)""")
            Dim value As Match = Regex.Match(m.Value, "value=""([^""]*)""")
            If name.Success Then form(name.Groups(1).Value) = HttpUtility.HtmlDecode(value.Groups(1).Value)
        Next
        For Each key As String In values.Keys
            form(key) = values(key)
        Next
        Dim body As New StringBuilder
        For Each key As String In form.Keys
            body.Append(HttpUtility.UrlEncode(key)).Append("="c).Append(HttpUtility.UrlEncode(form(key))).Append("&"c)
        Next
        Return Send(PagePath, body.ToString(), "application/x-www-form-urlencoded")
    End Function

    ''' <summary>Searches with the Show button.</summary>
    Public Function Show(ByVal fromDate As String, ByVal toDate As String, Optional ByVal ptNo As String = "", Optional ByVal userCode As String = "") As String
        Return PostBack(New NameValueCollection From {{"txtFrom", fromDate}, {"txtTo", toDate}, {"txtPtNo", ptNo},
                                                      {"hidUserCode", userCode}, {"BtnShow", " Show [Alt+H]"}})
    End Function

    ''' <summary>The repeater item prefix ("rptvisit$ctl02") of the row of a visit, or Nothing.</summary>
    Public Function RowOf(ByVal vscslno As String) As String
        Dim m As Match = Regex.Match(LastHtml, "name=""(rptvisit\$ctl\d+)\$vscslno""[^>]*value=""" & vscslno & """")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Public Function RowCount() As Integer
        Return Regex.Matches(LastHtml, "\$vscslno""").Count
    End Function

    ''' <summary>Calls a web method of the page with the paramData it takes.</summary>
    Public Function CallMethod(ByVal method As String, ByVal vscslno As String, ByVal docode As String, ByVal ptnum As String) As Dictionary(Of String, Object)
        Dim json As New JavaScriptSerializer
        Dim param As New Dictionary(Of String, Object) From {
            {"paramData", New Dictionary(Of String, String) From {{"vscslno", vscslno}, {"docode", docode}, {"ptnum", ptnum}}}}
        Dim answer As String = Send(PagePath & "/" & method, json.Serialize(param), "application/json; charset=utf-8")
        Return CType(json.Deserialize(Of Dictionary(Of String, Object))(answer)("d"), Dictionary(Of String, Object))
    End Function
End Class
