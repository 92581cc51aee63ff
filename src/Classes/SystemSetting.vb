Namespace Passwordstate

    Public Class SystemSetting

        ' The AD sync service reads the stored setting; the session's copy follows it.
        Public Shared Sub EnableADSyncDebug(value As String)
            Query("UPDATE SystemSettings SET Value = @p0 WHERE Name = 'EnableADSyncDebug'", value)
            HttpContext.Current.Session("EnableADSyncDebug") = value
        End Sub

    End Class

End Namespace
