Namespace Passwordstate

    ' The program's SQLite database, named by the "App" connection string in web.config.
    Friend Class Database

        ' Runs one statement with its values bound as @p0, @p1, ... and returns the rows it reads.
        Public Shared Function Query(sql As String, ParamArray values As Object()) As DataTable
            Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("App").ConnectionString),
                  command As New SqliteCommand(sql, connection)
                For index As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & index, values(index))
                Next
                connection.Open()
                Dim rows As New DataTable()
                rows.Load(command.ExecuteReader())
                Return rows
            End Using
        End Function

    End Class

End Namespace
