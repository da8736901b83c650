' Stand-in for Telerik's Telerik.Web.UI library: the page's script manager, AJAX manager and panel, and
' code blocks. No AJAX is rebuilt: the page works through full postbacks.
Namespace Telerik.Web.UI

    ' ScriptManager writes the scripts that ScriptManager.RegisterStartupScript registers.
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ' Renders nothing; it only holds its settings.
    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
        Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
    End Class

    ' Renders its children inside a div.
    Public Class RadAjaxPanel
        Inherits Panel
    End Class

    ' Renders its children.
    Public Class RadCodeBlock
        Inherits Control
    End Class

End Namespace

Namespace Telerik.Web

    Public Class SkinRegistrar
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, resourceName As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, resourceName)
        End Function
    End Class

End Namespace
