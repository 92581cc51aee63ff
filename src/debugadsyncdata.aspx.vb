Imports Passwordstate

''' <summary>
''' Code-behind for a page that lists, searches, exports and purges AD sync debug records. Every
''' grid load and every export calls SecurityGroup.QueryADSyncDebugData with the search text box and
''' the first three EventType check boxes, so the grid and the CSV apply the same filter.
''' </summary>
Public Class admin_securitygroups_debugadsyncdata
    Inherits System.Web.UI.Page

    Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents EnableADSyncDebug As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents DebugInformation As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Items 0, 1 and 2 are passed by position as three separate flags to the query, so the order
    ''' of the items in markup decides which flag each one sets.
    ''' </summary>
    Protected WithEvents EventType As Global.System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents SearchButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents RadGrid1 As Global.Telerik.Web.UI.RadGrid
    Protected WithEvents ReturnButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents RefreshGridButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents ExportButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents PurgeButton As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents GridActionsComboBox As Global.Telerik.Web.UI.RadComboBox
    Protected WithEvents GridActions As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents RadAjaxLoadingPanel1 As Global.Telerik.Web.UI.RadAjaxLoadingPanel
    Protected WithEvents MainPanel As Global.Telerik.Web.UI.RadAjaxPanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' The session check runs first. Then the NavFrom query value chooses which security admin role
    ''' is required. Redirecting with True ends the response, so a user without the role never
    ''' reaches the setup below.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

        If Request.QueryString("NavFrom") = "PasswordReset" Then
            If SecurityAdmin.QueryIfSecurityAdminRole("PR Security Groups") = False Then
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If
        Else
            If SecurityAdmin.QueryIfSecurityAdminRole("PS Security Groups") = False Then
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If
        End If

        ' Setup runs only on the first request, because postbacks keep control state.
        If Not Page.IsPostBack Then

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            GridSetting.LoadGridSettings("DebugADSync", Session("ScreenResolution"), RadGrid1)

            EnableADSyncDebug.SelectedValue = Session("EnableADSyncDebug")

            ' On a passive node, the controls that purge data, change grid settings or switch
            ' debugging are disabled. Clearing OnClientClick also drops the purge button's client
            ' script.
            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
                PurgeButton.Enabled = False
                PurgeButton.OnClientClick = Nothing
                PurgeButton.CssClass = "stLink_Disabled"
                EnableADSyncDebug.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The combo value picks one of three modes. "0" turns paging off and shows all rows. "Save"
    ''' keeps paging as it is and stores the current PageSize. Any other value is used as a page
    ''' size: for example, "50" turns paging on, sets PageSize to 50 and saves 50.
    ''' </summary>
    Protected Sub GridActionsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        Dim binding As String = GridActionsComboBox.SelectedValue

        If binding = "0" Then
            RadGrid1.AllowPaging = False
        ElseIf binding = "Save" Then								' if we aren't binding to all records, or to pages, then must be saving new default page size
            binding = RadGrid1.PageSize
        Else
            RadGrid1.AllowPaging = True
            ' The string is converted implicitly to an integer here, so values other than "0" and
            ' "Save" must be numeric.
            RadGrid1.PageSize = binding
        End If

        GridSetting.SaveGridSettings("DebugADSync", Session("ScreenResolution"), RadGrid1, binding)

        ' Resetting to the first page avoids a page index that would lie beyond the last page
        ' after the page size changes.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Setting the combo back to its prompt value means a later pick of the same action still
        ' counts as a change.
        Me.GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim strJS As String
        strJS = "displayPopupMessage('Grid Settings Successfully Saved.');"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", strJS, True)

    End Sub


    ''' <summary>
    ''' The data is queried again with the current search and event-type filters, then written as
    ''' CSV straight to the response output. The grid's own paging and column filters play no part
    ''' in the export.
    ''' </summary>
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        Dim byPassDisplaySensitive As Boolean = False

        Dim dt As DataTable = SecurityGroup.QueryADSyncDebugData(DebugInformation.Text, EventType.Items(0).Selected, EventType.Items(1).Selected, EventType.Items(2).Selected)

        ' "G" and the DebugID rename entry are settings interpreted inside Common.CreateCSVfile.
        Dim excludeColumns As String = "G"
        Dim columnMaxCount As String = ""
        Dim columnPasswordList As String = ""
        Dim columnPasswordText As String = ""
        Dim columnNotesList As String = ""
        Dim columnNotesText As String = ""
        Dim impersonatingAccount As String = ""
        Dim customDateColumns As String = ""
        Dim customDateColumnsFormat As String = ""
        Dim customHeaderText As String = ""
        Dim customCellText As String = ""

        Dim tw As IO.TextWriter = Response.Output
        Dim addDateTimeToFileName As Boolean = True
        Dim columnsToRename(0) As String
        columnsToRename(0) = "DebugID"

        Common.CreateCSVfile(byPassDisplaySensitive, dt, excludeColumns, columnMaxCount, columnPasswordList, columnPasswordText, columnNotesList, columnNotesText, impersonatingAccount, customDateColumns, customDateColumnsFormat, customHeaderText, customCellText, tw, addDateTimeToFileName, columnsToRename)

    End Sub


    ''' <summary>
    ''' Every Rebind in this page ends up here, so the search, refresh and purge buttons all reload
    ''' the grid with the filter values current at that moment.
    ''' </summary>
    Protected Sub RadGrid1_NeedDataSource(ByVal [source] As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        RadGrid1.DataSource = SecurityGroup.QueryADSyncDebugData(DebugInformation.Text, EventType.Items(0).Selected, EventType.Items(1).Selected, EventType.Items(2).Selected)

    End Sub


    ''' <summary>
    ''' Only the listed filter options are kept in the grid's filter menu. The index advances only
    ''' when an item is kept, because RemoveAt shifts later items down. For example, with [NoFilter,
    ''' Between, Contains], i=0 is kept, Between at i=1 is removed, and Contains moves to index 1
    ''' and is then kept.
    ''' </summary>
    Private Sub RadGrid1_Init(sender As Object, e As EventArgs) Handles RadGrid1.Init

        Dim filterContextMenu = RadGrid1.FilterMenu
        Dim i As Integer = 0

        While (i < filterContextMenu.Items.Count)
            If filterContextMenu.Items(i).Text = "NoFilter" Or filterContextMenu.Items(i).Text = "Contains" Or filterContextMenu.Items(i).Text = "DoesNotContain" Or filterContextMenu.Items(i).Text = "StartsWith" Or filterContextMenu.Items(i).Text = "EndsWith" Or filterContextMenu.Items(i).Text = "EqualTo" Or filterContextMenu.Items(i).Text = "NotEqualTo" Or filterContextMenu.Items(i).Text = "GreaterThan" Or filterContextMenu.Items(i).Text = "LessThan" Or filterContextMenu.Items(i).Text = "GreaterThanOrEqualTo" Or filterContextMenu.Items(i).Text = "LessThanOrEqualTo" Then
                i = i + 1
            Else
                filterContextMenu.Items.RemoveAt(i)
            End If
        End While

    End Sub


    ''' <summary>
    ''' This mirrors the NavFrom branch in Page_Load, sending the user back to the matching security
    ''' groups list.
    ''' </summary>
    Protected Sub ReturnButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReturnButton.Click

        If Request.QueryString("NavFrom") = "PasswordReset" Then
            Response.Redirect("/admin/passwordresetportal/securitygroups/default.aspx")
        Else
            Response.Redirect("/admin/securitygroups/default.aspx")
        End If

    End Sub


    ''' <summary>
    ''' The grid is rebound after the purge so it queries again and shows the emptied data.
    ''' </summary>
    Protected Sub PurgeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PurgeButton.Click

        SecurityGroup.PurgeADSyncDebugData()
        RadGrid1.Rebind()

    End Sub


    Protected Sub RefreshGridButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshGridButton.Click

        RadGrid1.Rebind()

    End Sub


    ''' <summary>
    ''' The selected value is stored through SystemSetting. The alert tells the user that the change
    ''' is picked up by a separate service rather than taking effect right away.
    ''' </summary>
    Protected Sub EnableADSyncDebug_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EnableADSyncDebug.SelectedIndexChanged

        SystemSetting.EnableADSyncDebug(EnableADSyncDebug.SelectedValue)

        RadAjaxManager1.Alert("The Passwordstate Windows Service will pickup this change within the next 5 minutes.")

    End Sub


    ''' <summary>
    ''' Rebinding is enough to run a search, because NeedDataSource reads the search box and check
    ''' boxes on each load.
    ''' </summary>
    Protected Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        RadGrid1.Rebind()
    End Sub
End Class
