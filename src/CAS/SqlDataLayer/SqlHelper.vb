Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.SqlDataLayer

    ''' <summary>
    ''' The database calls the BLLs make, on the connection string "CAS" of web.config. Values are
    ''' sent as parameters: the first value is @p1 in the SQL, the next @p2, and so on; Nothing goes
    ''' as NULL.
    ''' </summary>
    Public Class SqlHelper

        Public Shared Function ExecuteDataTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection As NpgsqlConnection = Open(), command As NpgsqlCommand = CreateCommand(connection, sql, values)
                Dim table As New DataTable
                Using reader As NpgsqlDataReader = command.ExecuteReader()
                    table.Load(reader)
                End Using
                Return table
            End Using
        End Function

        ''' <summary>The first column of the first row as text, "" when there is no row or it is NULL.</summary>
        Public Shared Function ExecuteScalar(ByVal sql As String, ByVal ParamArray values() As Object) As String
            Using connection As NpgsqlConnection = Open(), command As NpgsqlCommand = CreateCommand(connection, sql, values)
                Return Convert.ToString(command.ExecuteScalar())
            End Using
        End Function

        Public Shared Function ExecuteNonQuery(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using connection As NpgsqlConnection = Open(), command As NpgsqlCommand = CreateCommand(connection, sql, values)
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Private Shared Function Open() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            connection.Open()
            Return connection
        End Function

        Private Shared Function CreateCommand(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal values() As Object) As NpgsqlCommand
            Dim command As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & (i + 1), If(values(i), DBNull.Value))
            Next
            Return command
        End Function

    End Class

End Namespace
