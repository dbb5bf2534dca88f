Imports System.Configuration
Imports Npgsql

''' <summary>
''' Runs parameterised SQL on the SSO database (connection string "SSO" in the configuration).
''' Parameters are passed as name/value pairs: Db.Query("select * from customer where id = @id", "id", 5).
''' </summary>
Public NotInheritable Class Db

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each call opens a new connection from the "SSO" connection string. The caller owns it and
    ''' must dispose of it, as the methods below do with Using.
    ''' </summary>
    Public Shared Function Connect() As NpgsqlConnection
        Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("SSO").ConnectionString)
        connection.Open()
        Return connection
    End Function

    Private Shared Function Command(connection As NpgsqlConnection, sql As String, parameters As Object()) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(sql, connection)
        ' The arguments are read in pairs, name then value, so ("id", 5) gives one parameter @id =
        ' 5. A trailing unpaired name is ignored, and a Nothing value is sent as DBNull, that is
        ' SQL NULL.
        For index As Integer = 0 To parameters.Length - 2 Step 2
            cmd.Parameters.AddWithValue(CStr(parameters(index)), If(parameters(index + 1), DBNull.Value))
        Next
        Return cmd
    End Function

    Public Shared Function Query(sql As String, ParamArray parameters As Object()) As DataTable
        Using connection As NpgsqlConnection = Connect(), cmd As NpgsqlCommand = Command(connection, sql, parameters)
            Dim table As New DataTable()
            Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                table.Load(reader)
            End Using
            Return table
        End Using
    End Function

    Public Shared Function Execute(sql As String, ParamArray parameters As Object()) As Integer
        Using connection As NpgsqlConnection = Connect(), cmd As NpgsqlCommand = Command(connection, sql, parameters)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Shared Function Scalar(sql As String, ParamArray parameters As Object()) As Object
        Using connection As NpgsqlConnection = Connect(), cmd As NpgsqlCommand = Command(connection, sql, parameters)
            Dim value As Object = cmd.ExecuteScalar()
            ' ExecuteScalar gives DBNull for a NULL value and null when there is no row. Both
            ' reach the caller as Nothing.
            If value Is DBNull.Value Then Return Nothing
            Return value
        End Using
    End Function

End Class
