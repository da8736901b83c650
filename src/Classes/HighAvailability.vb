Namespace Passwordstate

    Public Class HighAvailability

        ' A node that has not polled within this many minutes is shown with a heartbeat issue.
        Public Const HeartbeatMinutes As Integer = 10

        ' The HA nodes, all of them when ServerName is "", with their polling health worked out.
        Public Shared Function QueryHANodes(ServerName As String) As DataTable
            Dim nodes As DataTable = Database.Query("SELECT HANodeID, ServerName, BuildNo, HAMode, InstallPath, PollHeartbeatTime FROM HANodes " &
                                                    "WHERE @p0 = '' OR ServerName = @p0 ORDER BY ServerName", ServerName)
            nodes.Columns.Add("HAHeartbeatIssue", GetType(Boolean))
            nodes.Columns.Add("HAHealthTooltip", GetType(String))
            For Each node As DataRow In nodes.Rows
                Dim lastPoll As Object = node("PollHeartbeatTime")
                node("HAHeartbeatIssue") = IsDBNull(lastPoll) OrElse lastPoll < DateTime.Now.AddMinutes(-HeartbeatMinutes)
                node("HAHealthTooltip") = If(node("HAHeartbeatIssue"),
                    "This node has not polled the primary server in the last " & HeartbeatMinutes & " minutes.",
                    "This node last polled the primary server at " & lastPoll.ToString() & ".")
            Next
            Return nodes
        End Function

        Public Shared Sub DeleteHANode(HANodeID As Integer)
            Database.Query("DELETE FROM HANodes WHERE HANodeID = @p0", HANodeID)
        End Sub

    End Class

End Namespace
