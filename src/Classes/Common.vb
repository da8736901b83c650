Namespace Passwordstate

    Public Class Common

        ' Sends a visitor whose session has no signed-in user to the sign-in page, which brings them back.
        Public Shared Sub QuerySessionStatus(PagePath As String)
            If HttpContext.Current.Session("UserID") = "" Then
                HttpContext.Current.Response.Redirect("/logon.aspx?ReturnUrl=" & HttpUtility.UrlEncode(PagePath), True)
            End If
        End Sub

        ' The style block for the page's head: the BaseColor class in the colour that web.config gives.
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">.BaseColor { background-color: " & ConfigurationManager.AppSettings("BaseColor") & "; color: #FFFFFF; }</style>"
        End Function

    End Class

End Namespace
