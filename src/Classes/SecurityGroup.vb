Namespace Passwordstate

    Public Class SecurityGroup

        Public Shared Function QueryADSyncDebugData(debugInformation As String, information As Boolean, warning As Boolean, [error] As Boolean) As DataTable
            ' An empty search text matches every row. An unticked event type becomes "", which
            ' fills its IN slot without matching a type, so with all three unticked no rows come
            ' back. Rows come newest first.
            Return Query("SELECT DebugID, DebugDateTime, DebugInformation, EventType FROM ADSyncDebug WHERE DebugInformation LIKE '%' || @p0 || '%' AND EventType IN (@p1, @p2, @p3) ORDER BY DebugDateTime DESC, DebugID DESC",
                         debugInformation, If(information, "Information", ""), If(warning, "Warning", ""), If([error], "Error", ""))
        End Function

        Public Shared Sub PurgeADSyncDebugData()
            Query("DELETE FROM ADSyncDebug")
        End Sub

    End Class

End Namespace
