' Stand-in for Personify's data service client (SvcClient): "GetStoredProcedureDataXML" runs the named
' PostgreSQL function of the stand-in member database (connection string "Member") with the request's
' parameters and answers its rows as XML.
Imports System.Configuration
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Personify.DataServices.Connect.PersonifyDataSvc

Namespace Global.Personify.DataServices.Connect

    Public Class SvcClient

        Private Shared ReadOnly Identifier As New Regex("^[A-Za-z_][A-Za-z0-9_]*$")

        Public Sub New(user As String, password As String)
            If String.IsNullOrEmpty(user) Then Throw New ArgumentException("A data service user is required.", NameOf(user))
        End Sub

        Public Function Post(Of T)(method As String, request As Object) As T
            If method <> "GetStoredProcedureDataXML" Then Throw New NotSupportedException("Unknown data service method: " & method)
            Dim spRequest As StoredProcedureRequest = TryCast(request, StoredProcedureRequest)
            If spRequest Is Nothing Then Throw New ArgumentException("A StoredProcedureRequest is required.", NameOf(request))
            Dim output As New StoredProcedureOutput With {.Data = RunFunction(spRequest)}
            Return DirectCast(CObj(output), T)
        End Function

        ' select * from name(arg => @p0, ...): only identifiers go into the text, values are parameters.
        Private Shared Function RunFunction(spRequest As StoredProcedureRequest) As String
            Dim name As String = spRequest.StoredProcedureName
            If name Is Nothing OrElse Not Identifier.IsMatch(name) Then Throw New ArgumentException("Bad stored procedure name: " & name)
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Member")
            If settings Is Nothing Then Throw New ConfigurationErrorsException("The connection string Member is missing.")

            Using connection As New NpgsqlConnection(settings.ConnectionString), command As New NpgsqlCommand()
                command.Connection = connection
                Dim arguments As New List(Of String)
                If spRequest.SPParameterList IsNot Nothing Then
                    For Each parameter As StoredProcedureParameter In spRequest.SPParameterList
                        Dim argument As String = If(parameter.Name, "").TrimStart("@"c)
                        If Not Identifier.IsMatch(argument) Then Throw New ArgumentException("Bad parameter name: " & parameter.Name)
                        Dim placeholder As String = "p" & arguments.Count
                        arguments.Add(argument & " => @" & placeholder)
                        command.Parameters.AddWithValue(placeholder, If(CObj(parameter.Value), DBNull.Value))
                    Next
                End If
                command.CommandText = "select * from " & name & "(" & String.Join(", ", arguments) & ")"
                connection.Open()
                Using reader As NpgsqlDataReader = command.ExecuteReader()
                    Dim data As New XElement("Data")
                    While reader.Read()
                        Dim row As New XElement("Row")
                        For i As Integer = 0 To reader.FieldCount - 1
                            Dim value As String = If(reader.IsDBNull(i), "", Convert.ToString(reader.GetValue(i)))
                            row.Add(New XElement(System.Xml.XmlConvert.EncodeLocalName(reader.GetName(i)), value))
                        Next
                        data.Add(row)
                    End While
                    Return data.ToString(SaveOptions.DisableFormatting)
                End Using
            End Using
        End Function

    End Class

End Namespace
