Namespace Passwordstate

    Public Class SecurityAdmin

        ' True when the signed-in user holds this security admin role.
        Public Shared Function QueryIfSecurityAdminRole(RoleName As String) As Boolean
            Return Database.Query("SELECT 1 FROM SecurityAdminRoles WHERE UserID = @p0 AND RoleName = @p1",
                                  HttpContext.Current.Session("UserID"), RoleName).Rows.Count > 0
        End Function

    End Class

End Namespace
