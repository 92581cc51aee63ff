<%@ Application Language="VB" %>
<script runat="server">
    ' Stand-in for the product's sign-in: each new session signs in the user that web.config's SignInUser names,
    ' takes the screen resolution from web.config, and the AD sync debug and passive node settings from the settings table.
    Sub Session_Start(sender As Object, e As EventArgs)
        Session("UserID") = ConfigurationManager.AppSettings("SignInUser")
        Session("ScreenResolution") = ConfigurationManager.AppSettings("ScreenResolution")
        Session("EnableADSyncDebug") = Passwordstate.Database.Setting("EnableADSyncDebug")
        Session("PassiveNode") = Passwordstate.Database.Setting("PassiveNode")
    End Sub
</script>
