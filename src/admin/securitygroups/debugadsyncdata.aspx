<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="debugadsyncdata.aspx.vb" Inherits="admin_securitygroups_debugadsyncdata" ValidateRequest="true" ViewStateEncryptionMode="Always" %>


<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
<link rel="stylesheet" href="~/App_Themes/stylesheet-8000.css" type="text/css" />
<link rel="stylesheet" href="~/App_Themes/Menu.Metro.css" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-1.12.4.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8680.min.js"></script>
<title></title>
<asp:Literal ID="litHead" runat="server" />
<telerik:RadCodeBlock runat="server">
       <style>
        <%= Telerik.Web.SkinRegistrar.GetWebResourceUrl(Page, GetType(Telerik.Web.UI.RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png")%>
        </style> 
    </telerik:RadCodeBlock>
<telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
<script type="text/javascript">
    //We have to cancel Ajax if the user clicks on the ExportButton, due to the error below (remember to include the ClientEvents for RadAjaxManager, and the AjaxUpdateControl as well):
    //Sys.WebForms.PageRequestManagerParserErrorException: The message received from the server could not be parsed. Common causes for this error are when the response is modified by calls to Response.Write(), response filters, HttpModules, or server trace is enabled.
    function onRequestStart(sender, args) {
        if (args.get_eventTarget().indexOf("ExportButton") >= 0) {
            args.set_enableAjax(false);
        }

        if (args.get_eventTarget().indexOf("ExportAllButton") >= 0) {
            args.set_enableAjax(false);
        }
    }
       
    function ShowReportLoading() {
        var URL = '';
              
        URL = '/reportloading.aspx';
        top.openMyRadWindow(URL, '320', '190');
        return true;        
    }

    function GridActionsIndexChanging(sender, eventArgs) {
        var numberRecords = eventArgs.get_item().get_value()

        if (numberRecords == '0') {
            var alertMessage = "Are you sure you want to display All Records - this could cause slow page loading times depending on how many records there are to display?";
            var proceed = confirm(alertMessage);
            if (!proceed)
                eventArgs.set_cancel(true);
        }
    }

    function RefreshGrid() {
        displayPopupMessage('Grid Has Been Refreshed.');
    }

    function DataPurged() {
        displayPopupMessage('Debug data has been purged.');
    }

    function performSearch() {
        window.location.href = document.getElementById('SearchButton').href; //.click() doesn't work in Firefox and Chrome, so had to replace with this
    }
</script>
</telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
     <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600"></telerik:RadScriptManager>
     <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" AsyncPostBackTimeout="3600" ApplyStyleSheetSkin="true">
         <ClientEvents OnRequestStart="onRequestStart" />
        <AjaxSettings>
             <telerik:AjaxSetting AjaxControlID="RadGrid1">
                 <UpdatedControls>
                     <telerik:AjaxUpdatedControl ControlID="RadGrid1" />                   
                </UpdatedControls>
            </telerik:AjaxSetting>
             <telerik:AjaxSetting AjaxControlID="ExportButton">
                 <UpdatedControls>
                     <telerik:AjaxUpdatedControl ControlID="RadGrid1" />                  
                </UpdatedControls>
            </telerik:AjaxSetting>
        </AjaxSettings>
    </telerik:RadAjaxManager>

     <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel runat="server" ID="MainPanel" ApplyStyleSheetSkin="true" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
         <div class="title"><asp:Image runat="server" ID="Image2" ApplyStyleSheetSkin="true" ImageUrl="~/images/black-security-groups-16.png" ImageAlign="Baseline" />&nbsp;Debug AD Sync Data</div> 
    <div class="line" style="width: 240px;"></div>  
        By enabling the Debug option below, the scheduled AD Synchronization process will add debug information to the grid below. The scheduled AD Synchronization process is performed by the Passwordstate Windows Service, and a maximum of 7 days worth of data will be retained.<br /><br />
        <div style="float: left; padding-top: 4px;"><strong>Enable Debugging:</strong></div>
        <asp:RadioButtonList runat="server" ID="EnableADSyncDebug" style="float: left;" RepeatDirection="Horizontal" ApplyStyleSheetSkin="true" AutoPostBack="true">
            <asp:ListItem Text="Yes" value="True" />
            <asp:ListItem Text="No" value="False" />
        </asp:RadioButtonList>
        <br /><br />
        
         <fieldset style="height: 70px; width: 650px;">
        <legend>Search Debug Data</legend>
        <div style="padding-top: 10px; padding-left: 5px;">

            <table style="border: 0px;">
                <tr>
                    <td style="vertical-align: top;">
                        Debug Information : <asp:TextBox runat="server" ID="DebugInformation" ApplyStyleSheetSkin="true" Width="180px" MaxLength="100" onkeydown="if (event.keyCode == 13) { performSearch(); return false; }" />
                    </td>
                    <td style="vertical-align: top; width: 10px;">&nbsp;</td>
                    <td style="vertical-align: top;">
                        <asp:CheckBoxList runat="server" ID="EventType" ApplyStyleSheetSkin="true" RepeatDirection="Horizontal">
                            <asp:ListItem Text="Information" Value="Information" Selected="true" />                       
                            <asp:ListItem Text="Warning" Value="Warning" Selected="true" />
                            <asp:ListItem Text="Error" Value="Error" Selected="true" />
                        </asp:CheckBoxList>
                    </td>
                    <td style="vertical-align: top; width: 10px;">&nbsp;</td>
                    <td style="vertical-align: middle;">
                        <asp:LinkButton runat="server" ApplyStyleSheetSkin="true" ID="SearchButton" CssClass="stLink2" Text="Search" CausesValidation="false" />
                    </td>
                </tr>
            </table>
        </div>
    </fieldset>
    <br />
    <div>
    </div>
     <telerik:RadGrid ID="RadGrid1" runat="server" ApplyStyleSheetSkin="true" AllowPaging="True" AllowSorting="True" ShowStatusBar="true" Skin="Metro" AutoGenerateColumns="false" AllowFilteringByColumn="true" AllowColumnResize="True" PageSize="15" EnableLinqExpressions="false">  
       <MasterTableView DataKeyNames="DebugDateTime" ClientDataKeyNames="DebugDateTime">      
          <Columns>
              <telerik:GridDateTimeColumn DataField="DebugDateTime" HeaderText="Date" SortExpression="DebugDateTime" UniqueName="DebugDateTime" DataType="System.DateTime" ItemStyle-Width="175px" HeaderStyle-Width="175px" FilterControlWidth="140px" AutoPostBackOnFilter="false" CurrentFilterFunction="Contains" />
                                         
              <telerik:GridTemplateColumn  DataField="DebugInformation" UniqueName="DebugInformation" SortExpression="DebugInformation" HeaderText="Debug Information" DataType="System.String" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
                    <ItemTemplate><%#HttpUtility.HtmlEncode(Eval("DebugInformation").ToString())%></ItemTemplate>
                    <ItemStyle />
                </telerik:GridTemplateColumn>

                <telerik:GridTemplateColumn  DataField="EventType" UniqueName="EventType" SortExpression="EventType" HeaderText="Event Type" DataType="System.String" AutoPostBackOnFilter="true" CurrentFilterFunction="Contains">
                    <ItemTemplate>
            <asp:Image runat="server" ID="InformationImage" ApplyStyleSheetSkin="true" BorderWidth="0" ImageUrl="~/images/event-information.png" Style="width: 16px; height: 16px; margin-bottom: -3px;" Visible='<%#iif(Eval("EventType") = "Information", "True", "False")%>' />
            <asp:Image runat="server" ID="ErrorImage" ApplyStyleSheetSkin="true" BorderWidth="0" ImageUrl="~/images/event-error.png" Style="width: 16px; height: 16px; margin-bottom: -3px;" Visible='<%#iif(Eval("EventType") = "Error", "True", "False")%>'  />
            <asp:Image runat="server" ID="WarningImage" ApplyStyleSheetSkin="true" BorderWidth="0" ImageUrl="~/images/event-warning.png" Style="width: 16px; height: 16px; margin-bottom: -3px;" Visible='<%#iif(Eval("EventType") = "Warning", "True", "False")%>'  />
            <%#HttpUtility.HtmlEncode(Eval("EventType").ToString())%>
        </ItemTemplate>
                    <ItemStyle />
                </telerik:GridTemplateColumn>                                           
                 
          </Columns>  
           <PagerStyle Mode="NextPrevAndNumeric" />   
        </MasterTableView>
         <GroupingSettings CaseSensitive="false" />
         <ClientSettings AllowColumnsReorder="true" ReorderColumnsOnClient="false" ColumnsReorderMethod="Reorder" EnableRowHoverStyle="true">
             <Selecting AllowRowSelect="false" />
             <Resizing AllowResizeToFit="true" AllowColumnResize="true" AllowRowResize="false" ResizeGridOnColumnResize="false" ClipCellContentOnResize="false" EnableRealTimeResize="false" /> 
         </ClientSettings>    
        <FilterMenu Skin="Metro" EnableTheming="true">
            <CollapseAnimation Type="OutQuint" Duration="200"></CollapseAnimation>
        </FilterMenu>
  </telerik:RadGrid>
    <div style="margin-top: 8px;">
    <asp:LinkButton runat="server" ApplyStyleSheetSkin="true" ID="ReturnButton" CssClass="stLink" Text="Return" />&nbsp;|&nbsp;
    <asp:LinkButton runat="server" ApplyStyleSheetSkin="true" ID="RefreshGridButton" CssClass="stLink" CausesValidation="false" ToolTip="Refresh the contents of the Grid" OnClientClick="RefreshGrid();">Refresh Grid</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton runat="server" ApplyStyleSheetSkin="true" ID="ExportButton" CssClass="stLink" CausesValidation="false" ToolTip="Export the debug data to a csv file" OnClientClick="return ShowReportLoading();">Export</asp:LinkButton>&nbsp;|&nbsp;
    <asp:LinkButton runat="server" ApplyStyleSheetSkin="true" ID="PurgeButton" CssClass="stLink" CausesValidation="false" ToolTip="Purge all the debug data on this screen" OnClientClick="DataPurged();">Purge Debug Data</asp:LinkButton>&nbsp;|&nbsp;
    <div id="GridActions" runat="server" style="display:inline;">
        <telerik:RadComboBox ApplyStyleSheetSkin="true" runat="server" ID="GridActionsComboBox" Width="160px" Skin="Metro" AutoPostBack="true" OnClientSelectedIndexChanging="GridActionsIndexChanging">
            <Items>
                <telerik:RadComboBoxItem runat="server" Text="Grid Layout Actions..." ApplyStyleSheetSkin="true" Font-Italic="true" />

                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Save Grid Layout" Value="Save" ImageUrl="/images/black-save-16.png" />
                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Reset to 10 Records" Value="10" ImageUrl="/images/black-bars-10-16.png" />
                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Reset to 20 Records" Value="20" ImageUrl="/images/black-bars-20-16.png" />
                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Reset to 30 Records" Value="30" ImageUrl="/images/black-bars-30-16.png" />
                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Reset to 40 Records" Value="40" ImageUrl="/images/black-bars-40-16.png" />
                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Reset to 50 Records" Value="50" ImageUrl="/images/black-bars-50-16.png" />
                <telerik:RadComboBoxItem runat="server" ApplyStyleSheetSkin="true" Text="Reset to All Records" Value="0" ImageUrl="/images/black-bars-all-16.png" />

            </Items>
        </telerik:RadComboBox>
    </div>
    </div>

    </div>
            </div>
    <telerik:RadAjaxLoadingPanel ID="RadAjaxLoadingPanel1" runat="server" ApplyStyleSheetSkin="true" Skin="Metro" Width="50px" Height="50px" EnableSkinTransparency="True" BackgroundTransparency="100">
    </telerik:RadAjaxLoadingPanel>
    </telerik:RadAjaxPanel>
    </div>

    
    </form>
</body>
</html>
