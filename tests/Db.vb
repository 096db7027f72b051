Imports System.Configuration
Imports Npgsql

''' <summary>Reads the test database that the connection string "CAS" of App.config names.</summary>
Module Db
    ''' <summary>The rows of sql, whose parameters @p0, @p1 … take values in turn.</summary>
    Function Fill(ByVal sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Using conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString),
              adapter As New NpgsqlDataAdapter(sql, conn)
            For i As Integer = 0 To values.Length - 1
                adapter.SelectCommand.Parameters.AddWithValue("p" & i, values(i))
            Next
            adapter.Fill(dt)
        End Using
        Return dt
    End Function
End Module
