Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Runs the business classes' SQL on the database named by the "CAS" connection string.
    ''' Values go in as parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Friend NotInheritable Class DataAccess

        Public Shared Function OpenConnection() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            conn.Open()
            Return conn
        End Function

        Public Shared Function CreateCommand(ByVal conn As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using conn As NpgsqlConnection = OpenConnection()
                Using adapter As New NpgsqlDataAdapter(CreateCommand(conn, sql, values))
                    adapter.Fill(dt)
                End Using
            End Using
            Return dt
        End Function
    End Class
End Namespace
