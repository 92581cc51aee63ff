' Uses the served site as a browser does: keeps the session cookie and posts the page's form back, and reads the site's database.
Public Class Browser
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri(Environment.GetEnvironmentVariable("SITE_URL"))}
    Private Path As String
    Public Response As HttpResponseMessage
    Public Html As String

    Public Function Open(url As String) As String
        Path = url
        Return Send(New HttpRequestMessage(HttpMethod.Get, url))
    End Function

    ' __doPostBack(target, "") with the page's inputs as shown, ticked boxes only; changes are name, value pairs (Nothing leaves one out).
    Public Function Post(target As String, ParamArray changes() As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input ([^>]*)>")
            Dim tag = input.Groups(1).Value
            If Not Regex.IsMatch(tag, "type=""(checkbox|radio)""") OrElse tag.Contains("checked") Then fields(Regex.Match(tag, "name=""([^""]*)").Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)").Groups(1).Value)
        Next
        fields("__EVENTTARGET") = target
        For i = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        Return Send(New HttpRequestMessage(HttpMethod.Post, Path) With {.Content = New FormUrlEncodedContent(fields.Where(Function(field) field.Value IsNot Nothing))})
    End Function

    Private Function Send(request As HttpRequestMessage) As String
        Response = Client.Send(request)
        Html = Response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ' The Debug Information of each row that the grid shows.
    Public Function Rows() As List(Of String)
        Return Regex.Matches(Html, "<td style=""width:175px;"">[^<]*</td><td>([^<]*)</td>").Select(Function(row) row.Groups(1).Value).ToList()
    End Function

    Public Shared Function Sql(query As String) As String
        Using sqlite = Process.Start(New ProcessStartInfo("sqlite3", {Environment.GetEnvironmentVariable("SITE_DB"), query}) With {.RedirectStandardOutput = True})
            Return sqlite.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function
End Class
