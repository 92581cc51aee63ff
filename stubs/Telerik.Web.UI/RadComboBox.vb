' Stand-in for Telerik's RadComboBox: a drop-down list that asks the page's client function before it posts back.
Namespace Telerik.Web.UI

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler
        Public ReadOnly Property Items As New List(Of RadComboBoxItem)
        Public Property AutoPostBack As Boolean
        Public Property OnClientSelectedIndexChanging As String
        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Select)
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return If(ViewState("SelectedIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        Public Property SelectedValue As String
            Get
                Return Items(SelectedIndex).Value
            End Get
            Set(value As String)
                SelectedIndex = Items.FindIndex(Function(item) item.Value = value)
            End Set
        End Property

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim index = Items.FindIndex(Function(item) item.Value = postCollection(postDataKey))
            If index < 0 OrElse index = SelectedIndex Then Return False
            SelectedIndex = index
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs)
        End Sub

        ' The client function gets (sender, args): args.get_item().get_value() is the chosen value, args.set_cancel(true) keeps the old choice.
        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            ' Unlike Telerik's RadComboBox, which calls the client handler on every change, this
            ' stub calls OnClientSelectedIndexChanging only when AutoPostBack is set.
            If AutoPostBack Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, "var c=false,v=this.value;" & OnClientSelectedIndexChanging & "(this,{get_item:function(){return{get_value:function(){return v}}},set_cancel:function(x){c=x}});if(c){this.selectedIndex=" & SelectedIndex & ";return}" & Page.ClientScript.GetPostBackEventReference(Me, ""))
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For i = 0 To Items.Count - 1
                writer.Write("<option value=""{0}""{1}>{2}</option>", HttpUtility.HtmlAttributeEncode(Items(i).Value), If(i = SelectedIndex, " selected=""selected""", ""), HttpUtility.HtmlEncode(Items(i).Text))
            Next
        End Sub
    End Class

    Public Class RadComboBoxItem
        Inherits WebControl
        Private ItemValue As String
        Public Property Text As String

        Public Property Value As String
            Get
                Return If(ItemValue, Text)
            End Get
            Set(value As String)
                ItemValue = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Empty in this stub, whereas Telerik's version carries the new and the old Text and Value.
    ''' </summary>
    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace
