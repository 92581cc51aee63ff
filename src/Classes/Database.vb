Namespace Passwordstate

    ' The product's database, here the SQLite file that web.config's "Database" connection string names.
    Public Module Database

        Public Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString), command As New SqliteCommand(sql, connection)
                For i = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                connection.Open()
                Dim table As New DataTable
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

        Public Function Setting(name As String) As String
            Dim table = Query("SELECT Value FROM SystemSettings WHERE Name = @p0", name)
            ' A name with no row gives "" rather than an error.
            Return If(table.Rows.Count = 0, "", table.Rows(0)(0).ToString())
        End Function

        Friend Function UserID() As String
            ' Nothing when the session has no signed-in user.
            Return HttpContext.Current.Session("UserID")
        End Function

    End Module

End Namespace
