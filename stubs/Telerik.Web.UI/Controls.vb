' Stand-in for Telerik's RadControls for ASP.NET AJAX: the page's containers, script manager and ajax manager, as plain ASP.NET controls.
Namespace Telerik.Web.UI

    ' Settings that only a browser-side control would act on: kept as attributes, so that the markup parses.
    Public Class ClientSetting
        Implements IAttributeAccessor
        Private ReadOnly Values As New Dictionary(Of String, String)

        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Return If(Values.ContainsKey(key), Values(key), Nothing)
        End Function

        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
            Values(key) = value
        End Sub
    End Class

    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    Public Class RadAjaxLoadingPanel
        Inherits Panel
    End Class

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ' No partial-page updates: the page posts back whole, so the ajax settings only parse.
    Public Class RadAjaxManager
        Inherits WebControl
        Public ReadOnly Property ClientEvents As New ClientSetting
        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

        Public Sub Alert(text As String)
            Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), "alert", "alert(" & HttpUtility.JavaScriptStringEncode(text, True) & ");", True)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxSetting
        Inherits ClientSetting
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Inherits ClientSetting
    End Class

End Namespace

Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, name)
        End Function
    End Class

End Namespace
