Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>
        ''' True only when a SecurityAdmins row pairs the session's user with exactly this role.
        ''' </summary>
        Public Shared Function QueryIfSecurityAdminRole(role As String) As Boolean
            Return Query("SELECT 1 FROM SecurityAdmins WHERE UserID = @p0 AND Role = @p1", UserID(), role).Rows.Count > 0
        End Function

    End Class

End Namespace
