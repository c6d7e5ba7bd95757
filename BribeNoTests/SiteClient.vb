Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' A browser for the site that BribeNoTests/run.sh starts (BRIBENO_URL): it keeps the cookies, and posts a page's
''' form as a browser does, with the values the page rendered and those the test types in.
''' </summary>
Public Class SiteClient
    ''' <summary>
    ''' Falls back to the local address when BRIBENO_URL is not set.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BRIBENO_URL"), "http://127.0.0.1:8080/")
    ''' <summary>
    ''' With BRIBENO_SITE unset, the path is the relative App_Data/exact.db, resolved against the
    ''' current directory.
    ''' </summary>
    Public Shared ReadOnly DatabasePath As String = IO.Path.Combine(If(Environment.GetEnvironmentVariable("BRIBENO_SITE"), ""), "App_Data", "exact.db")

    ''' <summary>
    ''' Every request of this client uses this container, so cookies the site sets carry over from
    ''' page to page.
    ''' </summary>
    Private ReadOnly cookies As New CookieContainer()

    Public Property StatusCode As Integer
    ''' <summary>
    ''' Holds the body of the last response; Submit and Upload read the form from it, and tests may
    ''' edit it before submitting, as a user would tick a box.
    ''' </summary>
    Public Property Html As String
    Public Property Headers As WebHeaderCollection

    Public Sub New(Optional user As String = "admin")
        ' The user cookie is added before any request, so the first page is already served to that
        ' user.
        cookies.Add(New Uri(BaseUrl), New Cookie(Exact.Web.UI.Page.Base.UserCookie, user))
    End Sub

    ''' <summary>An environment on the site's database, for making and checking records.</summary>
    Public Shared Function SiteEnvironment() As Exact.Core.Environment
        Return New Exact.Core.Environment(DatabasePath, "admin")
    End Function

    Public Function [Get](page As String) As String
        Return Send(page, Nothing)
    End Function

    ''' <summary>Posts the current page's form with its rendered values, changed by the values given.</summary>
    Public Function Submit(Optional values As Dictionary(Of String, String) = Nothing) As String
        ' Keys and values are URL-encoded and joined with "&", matching the
        ' application/x-www-form-urlencoded type that Send uses by default.
        Return Send(FormAction(), String.Join("&", FormValues(values).Select(Function(f) WebUtility.UrlEncode(f.Key) & "=" & WebUtility.UrlEncode(f.Value))))
    End Function

    ''' <summary>Posts the current page's form as multipart/form-data, with a file.</summary>
    Public Function Upload(fileField As String, content As String, Optional values As Dictionary(Of String, String) = Nothing) As String
        ' A new Guid in "N" form gives 32 hex digits, making a boundary unlikely to appear in the
        ' posted values.
        Dim boundary = "----" & Guid.NewGuid().ToString("N")
        Dim body As New Text.StringBuilder()
        For Each f In FormValues(values)
            body.Append($"--{boundary}{vbCrLf}Content-Disposition: form-data; name=""{f.Key}""{vbCrLf}{vbCrLf}{f.Value}{vbCrLf}")
        Next
        ' The file part comes last under the name export.xml, followed by the closing boundary
        ' with its trailing "--".
        body.Append($"--{boundary}{vbCrLf}Content-Disposition: form-data; name=""{fileField}""; filename=""export.xml""{vbCrLf}Content-Type: text/xml{vbCrLf}{vbCrLf}{content}{vbCrLf}--{boundary}--{vbCrLf}")
        Return Send(FormAction(), body.ToString(), "multipart/form-data; boundary=" & boundary)
    End Function

    Private Function FormAction() As String
        ' Takes the action of the first post form in Html and decodes entities such as &amp; in
        ' its query string; Html must already hold a page, so Get comes first.
        Return WebUtility.HtmlDecode(Regex.Match(Html, "<form method=""post"" action=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>The form's values as a browser posts them: no disabled field, no unticked box.</summary>
    Private Function FormValues(values As Dictionary(Of String, String)) As List(Of KeyValuePair(Of String, String))
        Dim form As New List(Of KeyValuePair(Of String, String))
        ' A given key replaces the rendered field, which is skipped so the name is not posted
        ' twice.
        Dim given = If(values, New Dictionary(Of String, String))
        For Each m As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim name = Attr(m.Value, "name"), type = Attr(m.Value, "type")
            ' Leaves out inputs without a name, disabled ones and file inputs; a file goes in
            ' through Upload.
            If name Is Nothing OrElse given.ContainsKey(name) OrElse m.Value.Contains(" disabled") OrElse type = "file" Then Continue For
            If type = "checkbox" AndAlso Not m.Value.Contains(" checked") Then Continue For
            ' An input with no value attribute posts an empty string.
            form.Add(New KeyValuePair(Of String, String)(name, WebUtility.HtmlDecode(If(Attr(m.Value, "value"), ""))))
        Next
        ' A textarea or select counts as disabled only when " disabled" directly follows its name
        ' attribute.
        For Each m As Match In Regex.Matches(Html, "<textarea [^>]*name=""([^""]+)""(?! disabled)[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            If Not given.ContainsKey(m.Groups(1).Value) Then form.Add(New KeyValuePair(Of String, String)(m.Groups(1).Value, WebUtility.HtmlDecode(m.Groups(2).Value)))
        Next
        For Each m As Match In Regex.Matches(Html, "<select [^>]*name=""([^""]+)""(?! disabled)[^>]*>(.*?)</select>", RegexOptions.Singleline)
            If given.ContainsKey(m.Groups(1).Value) Then Continue For
            ' Only options rendered exactly as value="..." selected are posted, one pair per
            ' option, so a select with none marked posts nothing.
            For Each o As Match In Regex.Matches(m.Groups(2).Value, "<option value=""([^""]*)"" selected>")
                form.Add(New KeyValuePair(Of String, String)(m.Groups(1).Value, WebUtility.HtmlDecode(o.Groups(1).Value)))
            Next
        Next
        For Each v In given
            ' Given values come last, and a Nothing value drops the field altogether.
            If v.Value IsNot Nothing Then form.Add(v)
        Next
        Return form
    End Function

    Private Function Send(page As String, body As String, Optional contentType As String = "application/x-www-form-urlencoded") As String
        Dim request = CType(WebRequest.Create(New Uri(New Uri(BaseUrl), page)), HttpWebRequest)
        request.CookieContainer = cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = contentType
            ' UTF8Encoding(False) writes no byte order mark, so the body starts with the first
            ' field.
            Using w As New IO.StreamWriter(request.GetRequestStream(), New Text.UTF8Encoding(False))
                w.Write(body)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        ' Disposes the response once the status, headers and body are kept.
        Using response
            StatusCode = CInt(response.StatusCode)
            Headers = response.Headers
            Using r As New IO.StreamReader(response.GetResponseStream())
                Html = r.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        ' Needs a leading space and double quotes; an attribute written any other way gives
        ' Nothing.
        Dim m = Regex.Match(tag, " " & name & "=""([^""]*)""")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function
End Class
