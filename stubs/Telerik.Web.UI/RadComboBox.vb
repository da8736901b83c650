' Stand-in for Telerik's Telerik.Web.UI library: RadComboBox as a plain select that posts back on change.
' Only the members that the page uses.
Namespace Telerik.Web.UI

    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Select)
        End Sub

        Public ReadOnly Property Items As New List(Of RadComboBoxItem)
        Public Property Skin As String
        Public Property AutoPostBack As Boolean
        ''' <summary>
        ''' OnClientSelectedIndexChanging is held but never rendered, so no client handler runs
        ''' before the postback, unlike Telerik, which calls the named script function first and
        ''' lets it cancel the change.
        ''' </summary>
        Public Property OnClientSelectedIndexChanging As String

        Private Property SelectedIndex As Integer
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

        ' Selects the posted value; when it differs, SelectedIndexChanged follows the page's Load.
        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            If postCollection(postDataKey) = SelectedValue Then Return False
            SelectedValue = postCollection(postDataKey)
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs())
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If AutoPostBack Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(Me, ""))
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            For index As Integer = 0 To Items.Count - 1
                writer.AddAttribute(HtmlTextWriterAttribute.Value, Items(index).Value)
                If index = SelectedIndex Then writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected")
                writer.RenderBeginTag(HtmlTextWriterTag.Option)
                writer.WriteEncodedText(Items(index).Text)
                writer.RenderEndTag()
            Next
        End Sub
    End Class

    Public Class RadComboBoxItem
        Inherits WebControl

        Private _value As String

        Public Property Text As String
        ''' <summary>
        ''' ImageUrl is held but not rendered, unlike Telerik, which shows the item's image beside
        ''' its text.
        ''' </summary>
        Public Property ImageUrl As String

        ' An item whose Value is not set uses its Text.
        Public Property Value As String
            Get
                Return If(_value, Text)
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace
