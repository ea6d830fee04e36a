Imports MySqlConnector

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>Runs SQL against the database of the connection string "CAS"; the values go in as @p0, @p1, …</summary>
    Friend Module DataAccess
        Private Function OpenCommand(sql As String, values() As Object) As MySqlCommand
            Dim command As New MySqlCommand(sql, New MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("CAS").ConnectionString))
            For i As Integer = 0 To values.Length - 1
                ' For example, ("… WHERE A = @p0 AND B = @p1", "x", Nothing) binds @p0 to "x" and
                ' @p1 to NULL.
                command.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            command.Connection.Open()
            Return command
        End Function

        Friend Function GetTable(sql As String, ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            ' The table is filled before the Using disposes the command and its connection, so the
            ' returned DataTable stays usable afterwards.
            Using command As MySqlCommand = OpenCommand(sql, values), connection As MySqlConnection = command.Connection
                table.Load(command.ExecuteReader())
            End Using
            Return table
        End Function

        Friend Function Execute(sql As String, ParamArray values() As Object) As Integer
            Using command As MySqlCommand = OpenCommand(sql, values), connection As MySqlConnection = command.Connection
                ' Returns the count of rows affected; the save methods treat a count above zero as
                ' success.
                Return command.ExecuteNonQuery()
            End Using
        End Function
    End Module
End Namespace
