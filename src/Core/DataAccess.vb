Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' The connection to the database named by the connection string "CAS" of the configuration, and
    ''' the commands run on it.
    ''' </summary>
    Friend Module DataAccess
        Friend Function Connect() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            conn.Open()
            Return conn
        End Function

        ''' <summary>A command on conn; parameters are given as name, value pairs, Nothing as NULL.</summary>
        Private Function Command(ByVal conn As NpgsqlConnection, ByVal sql As String, ByVal parameters() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, conn)
            For i As Integer = 0 To parameters.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(parameters(i)), If(parameters(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>Runs a statement on conn and returns the number of rows it wrote.</summary>
        Friend Function Execute(ByVal conn As NpgsqlConnection, ByVal sql As String, ParamArray parameters() As Object) As Integer
            Using cmd = Command(conn, sql, parameters)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Runs a query on a connection of its own and returns its rows.</summary>
        Friend Function Fill(ByVal sql As String, ParamArray parameters() As Object) As DataTable
            Dim dt As New DataTable
            Using conn = Connect(), cmd = Command(conn, sql, parameters), adapter As New NpgsqlDataAdapter(cmd)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function
    End Module
End Namespace
