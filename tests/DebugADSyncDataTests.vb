' The screen's jobs, through the served site.
Public Class DebugADSyncDataTests
    Const Screen = "/admin/securitygroups/debugadsyncdata.aspx"
    Private ReadOnly User As New Browser

    ' Each test starts from a new install's settings and 25 rows, "Debug row 1" the oldest to "Debug row 25" the newest.
    Public Sub New()
        ' i Mod 3 picks the type: row 1 is a Warning, row 2 an Error and row 3 Information, so row
        ' 25 (25 Mod 3 = 1) is a Warning. The times run from 10:01 to 10:25, so a higher number is
        ' newer.
        Dim rows = Enumerable.Range(1, 25).Select(Function(i) $"('2026-12-01 10:{i:00}:00', 'Debug row {i}', '{ {"Information", "Warning", "Error"}(i Mod 3)}')")
        ' Clears the screen's tables, sets every True setting to False and gives admin both
        ' Security Groups roles, which UserWithoutTheRoleIsSentAway later takes away.
        Browser.Sql("DELETE FROM ADSyncDebug; DELETE FROM GridSettings; DELETE FROM SecurityAdmins; UPDATE SystemSettings SET Value = 'False' WHERE Value = 'True';" &
                    "INSERT INTO SecurityAdmins VALUES ('admin', 'PS Security Groups'), ('admin', 'PR Security Groups');" &
                    "INSERT INTO ADSyncDebug (DebugDateTime, DebugInformation, EventType) VALUES " & String.Join(",", rows))
        User.Open(Screen)
    End Sub

    Private Shared Function Named(ParamArray numbers() As Integer) As IEnumerable(Of String)
        Return numbers.Select(Function(i) $"Debug row {i}")
    End Function

    <Fact>
    Public Sub SecurityAdministratorSeesTheDebugRows()
        ' The first page holds the 15 newest rows, 25 down to 11.
        Assert.Equal(Named(25, 24, 23, 22, 21, 20, 19, 18, 17, 16, 15, 14, 13, 12, 11), User.Rows())
        Assert.Contains("event-warning.png", User.Html.Substring(User.Html.IndexOf("Debug row 25")))
        Assert.Matches("value=""False"" checked", User.Html)
    End Sub

    <Fact>
    Public Sub PagesThroughTheRows()
        ' Reads the target of the page-2 link from the pager and posts it, so the page shows the
        ' 10 rows left after the first 15.
        User.Post(Regex.Match(User.Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)""> 2 <").Groups(1).Value)
        Assert.Equal(Named(10, 9, 8, 7, 6, 5, 4, 3, 2, 1), User.Rows())
    End Sub

    <Fact>
    Public Sub SortsByAColumnAndAgainInReverse()
        ' Sorting by text is string order, so rows 1, 10 and 11 come first. The second post
        ' reverses it to 9, 8, 7, because "9" sorts after "25".
        User.Post("RadGrid1", "__EVENTARGUMENT", "Sort$DebugInformation")
        Assert.Equal(Named(1, 10, 11), User.Rows().Take(3))
        User.Post("RadGrid1", "__EVENTARGUMENT", "Sort$DebugInformation")
        Assert.Equal(Named(9, 8, 7), User.Rows().Take(3))
    End Sub

    <Fact>
    Public Sub FiltersAColumnWithTheOfferedFunctions()
        Dim functions = Regex.Match(User.Html, "name=""RadGrid1\$ctl01\$Function1"".*?</select>", RegexOptions.Singleline).Value
        ' Column 1's menu offers 11 functions, not all 18 of the filter menu.
        Assert.Equal(11, Regex.Matches(functions, "<option").Count)
        Assert.DoesNotContain("Between", functions)
        ' The filter matches regardless of case: "ROW 2" finds rows 2 and 20 to 25.
        User.Post("RadGrid1$ctl01$Filter1", "RadGrid1$ctl01$Filter1", "ROW 2")
        Assert.Equal(Named(25, 24, 23, 22, 21, 20, 2), User.Rows())
        ' Clears the text filter and keeps only the dates after 10:22, which are rows 23 to 25.
        User.Post("RadGrid1$ctl01$Function0", "RadGrid1$ctl01$Filter1", "", "RadGrid1$ctl01$Function0", "GreaterThan", "RadGrid1$ctl01$Filter0", "2026-12-01 10:22:00")
        Assert.Equal(Named(25, 24, 23), User.Rows())
        ' EqualTo needs the whole text to match, and no row reads just "Debug row".
        User.Post("RadGrid1$ctl01$Function1", "RadGrid1$ctl01$Function1", "EqualTo", "RadGrid1$ctl01$Filter1", "Debug row")
        Assert.Empty(User.Rows())
    End Sub

    <Fact>
    Public Sub GridLayoutActionSetsThePageSize()
        ' Choosing 20 in the actions box saves and applies a page size of 20. The box then falls
        ' back to its prompt item.
        User.Post("GridActionsComboBox", "GridActionsComboBox", "20")
        Assert.Equal(20, User.Rows().Count)
        Assert.Matches("<option value=""Grid Layout Actions..."" selected", User.Html)
        Assert.Contains("displayPopupMessage('Grid Settings Successfully Saved.')", User.Html)
    End Sub

    <Fact>
    Public Sub SavedPageSizeAppliesInANewSession()
        User.Post("GridActionsComboBox", "GridActionsComboBox", "10")
        ' The saved page size is kept per user, so a new session shows 10 rows.
        Dim nextSession As New Browser
        nextSession.Open(Screen)
        Assert.Equal(10, nextSession.Rows().Count)
        nextSession.Post("GridActionsComboBox", "GridActionsComboBox", "0")
        ' "0" turns paging off, so a third session lists all 25 rows.
        Assert.Equal(25, New Browser().Open(Screen).Split("Debug row ").Length - 1)
    End Sub

    <Fact>
    Public Sub EnableDebuggingStoresTheSettingAndAlerts()
        ' Ticks the True radio button, posting back through its first item.
        User.Post("EnableADSyncDebug_0", "EnableADSyncDebug", "True")
        Assert.Contains("alert(""The Passwordstate Windows Service will pickup this change within the next 5 minutes."");", User.Html)
        Assert.Equal("True", Browser.Sql("SELECT Value FROM SystemSettings WHERE Name = 'EnableADSyncDebug'"))
        Assert.Matches("value=""True"" checked", New Browser().Open(Screen))
    End Sub

    <Fact>
    Public Sub UserWithoutTheRoleIsSentAway()
        ' With only the PS role left, the PasswordReset route sends the user to the error page,
        ' while the plain route still serves. With no role at all, Purge deletes nothing and the
        ' next open redirects.
        Browser.Sql("DELETE FROM SecurityAdmins WHERE Role = 'PR Security Groups'")
        User.Open(Screen & "?NavFrom=PasswordReset")
        Assert.Equal("/error/nonsecurityadmin.aspx", User.Response.Headers.Location.OriginalString)
        User.Open(Screen)
        Assert.Equal(HttpStatusCode.OK, User.Response.StatusCode)
        Browser.Sql("DELETE FROM SecurityAdmins")
        User.Post("PurgeButton")
        Assert.Equal("25", Browser.Sql("SELECT COUNT(*) FROM ADSyncDebug"))
        User.Open(Screen)
        Assert.Contains("not a Security Administrator", User.Open(User.Response.Headers.Location.OriginalString))
    End Sub

    <Fact>
    Public Sub PassiveNodeDisablesTheActions()
        ' The setting is changed before a new browser opens the screen, so that browser's first
        ' page load sees the passive node.
        Browser.Sql("UPDATE SystemSettings SET Value = 'True' WHERE Name = 'PassiveNode'")
        Dim User As New Browser
        User.Open(Screen)
        Assert.Matches("<select name=""GridActionsComboBox""[^>]* disabled", User.Html)
        Assert.Matches("name=""EnableADSyncDebug"" disabled", User.Html)
        Assert.Matches("<a id=""PurgeButton""[^>]* class=""[^""]*stLink_Disabled""", User.Html)
        Assert.DoesNotContain("DataPurged();""", User.Html)
    End Sub

    <Fact>
    Public Sub SearchNarrowsTheRowsByTextAndEventType()
        ' Unticks Warning. The rows holding "row 1" are 1 and 10 to 19; without the Warnings (1,
        ' 10, 13, 16, 19), the rows left are 18, 17, 15, 14, 12 and 11.
        User.Post("SearchButton", "DebugInformation", "row 1", "EventType$1", Nothing)
        Assert.Equal(Named(18, 17, 15, 14, 12, 11, 9, 8, 6, 5, 3, 2).Where(Function(row) row.StartsWith("Debug row 1")), User.Rows())
        ' The search text and Warning's unticked box carry over from the page, so with all three
        ' types unticked nothing matches.
        User.Post("SearchButton", "EventType$0", Nothing, "EventType$2", Nothing)
        Assert.Empty(User.Rows())
    End Sub

    <Fact>
    Public Sub RefreshGridShowsNewRows()
        ' This row is dated the next day, so it sorts above every seeded row.
        Browser.Sql("INSERT INTO ADSyncDebug (DebugDateTime, DebugInformation, EventType) VALUES ('2026-12-02 09:00:00', 'Debug row 26', 'Error')")
        User.Post("RefreshGridButton")
        Assert.Equal("Debug row 26", User.Rows()(0))
    End Sub

    <Fact>
    Public Sub ExportDownloadsTheSearchedRowsAsCSV()
        ' Searching "row 2" leaves rows 2 and 20 to 25, so the file has a header plus 7 lines,
        ' newest first, with DebugID renamed to Debug ID.
        Dim lines = User.Post("ExportButton", "DebugInformation", "row 2").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("text/csv", User.Response.Content.Headers.ContentType.MediaType)
        Assert.Matches("attachment; filename=debugadsyncdata_\d{8}_\d{6}\.csv", User.Response.Content.Headers.ContentDisposition.ToString())
        Assert.Equal("Debug ID,DebugDateTime,DebugInformation,EventType", lines(0))
        Assert.Equal(8, lines.Length)
        Assert.EndsWith(",Debug row 25,Warning", lines(1))
    End Sub

    <Fact>
    Public Sub PurgeRemovesTheRows()
        User.Post("PurgeButton")
        Assert.Empty(User.Rows())
        Assert.Equal("0", Browser.Sql("SELECT COUNT(*) FROM ADSyncDebug"))
    End Sub

    <Fact>
    Public Sub ReturnGoesBackToWhereTheUserCameFrom()
        User.Post("ReturnButton")
        Assert.Equal("/admin/securitygroups/default.aspx", User.Response.Headers.Location.OriginalString)
        User.Open(Screen & "?NavFrom=PasswordReset")
        User.Post("ReturnButton")
        Assert.Equal("/admin/passwordresetportal/securitygroups/default.aspx", User.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub ScriptsAndPagesThatTheButtonsOpenAreServed()
        Assert.Matches("function displayPopupMessage\(.*function openMyRadWindow\(", User.Open("/App_JScript/cs_library-8680.min.js").Replace(vbLf, ""))
        Assert.Contains("being prepared", User.Open("/reportloading.aspx"))
    End Sub
End Class
