' Stand-in for Telerik's Telerik.Web.UI library: RadMenu renders its items as nested lists of links that
' post back through full postbacks. Only the members that the page uses.
Namespace Telerik.Web.UI

    Public Class RadMenu
        Inherits WebControl
        Implements IPostBackEventHandler

        ' Calls the page's OnClientItemClicking function, if it has one, with a sender and event arguments
        ' that offer what the page's handlers use; says whether the click goes on to its postback.
        Private Const ClickingScript As String =
            "function radMenuItemClicking(handler, text) {" & vbLf &
            "    var cancel = false, item = { get_text: function () { return text; } };" & vbLf &
            "    if (typeof window[handler] == 'function')" & vbLf &
            "        window[handler]({ findItemByValue: function () { return { close: function () { } }; } }," & vbLf &
            "            { get_item: function () { return item; }, set_cancel: function (value) { cancel = value; } });" & vbLf &
            "    return !cancel;" & vbLf &
            "}"

        Public Event ItemClick(sender As Object, e As RadMenuEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Public ReadOnly Property Items As New List(Of RadMenuItem)
        Public ReadOnly Property ExpandAnimation As New AnimationSettings()
        Public ReadOnly Property CollapseAnimation As New AnimationSettings()
        Public Property Skin As String
        Public Property OnClientItemClicking As String
        ''' <summary>
        ''' ClickToOpen and the two animations are held but unused: every level is rendered open as
        ''' nested lists, unlike Telerik, which shows an item's children only on hover or, with
        ''' ClickToOpen, on click.
        ''' </summary>
        Public Property ClickToOpen As Boolean

        ' Searches the items of every level.
        Public Function FindItemByText(text As String) As RadMenuItem
            Return FindItemByText(Items, text)
        End Function

        Private Shared Function FindItemByText(items As List(Of RadMenuItem), text As String) As RadMenuItem
            For Each item As RadMenuItem In items
                Dim found As RadMenuItem = If(item.Text = text, item, FindItemByText(item.Items, text))
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ' The postback carries the clicked item's indices from the top level down, joined by ":".
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim levelItems As List(Of RadMenuItem) = Items
            Dim item As RadMenuItem = Nothing
            For Each index As String In eventArgument.Split(":"c)
                item = levelItems(CInt(index))
                levelItems = item.Items
            Next
            RaiseEvent ItemClick(Me, New RadMenuEventArgs(item))
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Page.ClientScript.RegisterClientScriptBlock(GetType(RadMenu), "ItemClicking", ClickingScript, True)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            RenderItems(writer, Items, "")
        End Sub

        Private Sub RenderItems(writer As HtmlTextWriter, levelItems As List(Of RadMenuItem), path As String)
            writer.RenderBeginTag(HtmlTextWriterTag.Ul)
            For index As Integer = 0 To levelItems.Count - 1
                Dim item As RadMenuItem = levelItems(index)
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                If item.ImageUrl <> "" Then
                    writer.AddAttribute(HtmlTextWriterAttribute.Src, ResolveUrl(item.ImageUrl))
                    writer.RenderBeginTag(HtmlTextWriterTag.Img)
                    writer.RenderEndTag()
                End If
                If item.Text <> "" Then
                    If item.Enabled Then
                        writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
                        writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "if (radMenuItemClicking('" & HttpUtility.JavaScriptStringEncode(OnClientItemClicking) & "', '" &
                            HttpUtility.JavaScriptStringEncode(item.Text) & "')) " & Page.ClientScript.GetPostBackEventReference(Me, path & index) & "; return false;")
                        writer.RenderBeginTag(HtmlTextWriterTag.A)
                    Else
                        writer.AddAttribute(HtmlTextWriterAttribute.Title, item.ToolTip)
                        writer.AddStyleAttribute(HtmlTextWriterStyle.Color, "GrayText")
                        writer.RenderBeginTag(HtmlTextWriterTag.Span)
                    End If
                    writer.WriteEncodedText(item.Text)
                    writer.RenderEndTag()
                End If
                If item.Items.Count > 0 Then RenderItems(writer, item.Items, path & index & ":")
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub
    End Class

    ' Enabled and ToolTip are WebControl's.
    Public Class RadMenuItem
        Inherits WebControl

        Public ReadOnly Property Items As New List(Of RadMenuItem)
        Public ReadOnly Property GroupSettings As New MenuItemGroupSettings()
        Public Property Text As String
        Public Property Value As String
        Public Property ImageUrl As String
        Public Property HoveredImageUrl As String
        Public Property ExpandedImageUrl As String
        Public Property FocusedCssClass As String
        ''' <summary>
        ''' PostBack is not read: every enabled item with text posts back when clicked, unlike
        ''' Telerik, where an item with PostBack set to False does not; the hovered and expanded
        ''' images, FocusedCssClass and GroupSettings are not rendered either.
        ''' </summary>
        Public Property PostBack As Boolean = True
    End Class

    Public Class RadMenuEventArgs
        Inherits EventArgs

        Public Sub New(item As RadMenuItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As RadMenuItem
    End Class

End Namespace
