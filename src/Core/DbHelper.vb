Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Runs SQL against the database that web.config's "CRM" connection string names. Values go
    ''' in as parameters: the n-th value is @p{n} in the SQL.
    ''' </summary>
    Public Class DbHelper
        ''' <summary>
        ''' Each call opens a new connection from the "CRM" connection string, and the caller owns
        ''' it and must dispose it, as GetTable and Scalar do with Using.
        ''' </summary>
        Public Shared Function Open() As NpgsqlConnection
            Dim conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CRM").ConnectionString)
            conn.Open()
            Return conn
        End Function

        Public Shared Function Command(ByVal conn As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                ' Names follow argument order, p0, p1 and so on, so the SQL writes @p0, @p1; a
                ' Nothing value is sent as DBNull.Value, which reaches the database as SQL NULL.
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using conn As NpgsqlConnection = Open()
                Dim dt As New DataTable
                ' DataTable.Load reads the reader to the end before Using closes the connection,
                ' so the table stays usable after it; its column names are the SQL's aliases.
                dt.Load(Command(conn, sql, values).ExecuteReader())
                Return dt
            End Using
        End Function

        Public Shared Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Using conn As NpgsqlConnection = Open()
                ' ExecuteScalar gives the first column of the first row, Nothing when there is no
                ' row, and DBNull.Value when that column is NULL.
                Return Command(conn, sql, values).ExecuteScalar()
            End Using
        End Function
    End Class
End Namespace
