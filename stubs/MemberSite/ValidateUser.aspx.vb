' Stand-in for the member system's ValidateUser.aspx: vp is "KEY=value|KEY=value..." encrypted with
' TIMSS.Common.Encryption; the answer is "YES$<memberid>" when exactly one member matches every known key
' (case-insensitive), else "NO".
Imports System.Configuration
Imports Npgsql

Namespace Global.MemberSite

    Public Class ValidateUser
        Inherits System.Web.UI.Page

        ' The members columns a key may name; other keys are ignored.
        Private Shared ReadOnly Columns As String() = {"memberid", "firstname", "lastname", "postalcode", "primaryemailaddress"}

        Private _answer As String = "NO"

        Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
            Dim pairs As String
            Try
                pairs = TIMSS.Common.Encryption.Decrypt(Request.QueryString("vp"))
            Catch ex As Exception
                Return
            End Try
            Dim memberId As String = FindMember(pairs)
            If memberId IsNot Nothing Then _answer = "YES$" & memberId
        End Sub

        ' The page is the answer text alone.
        Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)
            Response.ContentType = "text/plain"
            writer.Write(_answer)
        End Sub

        Private Shared Function FindMember(pairs As String) As String
            Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Member").ConnectionString), command As New NpgsqlCommand()
                Dim conditions As New List(Of String)
                For Each pair As String In pairs.Split("|"c)
                    Dim separator As Integer = pair.IndexOf("="c)
                    If separator < 0 Then Continue For
                    Dim column As String = pair.Substring(0, separator).Trim().ToLowerInvariant()
                    If Not Columns.Contains(column) Then Continue For
                    conditions.Add("lower(" & column & ") = lower(@p" & conditions.Count & ")")
                    command.Parameters.AddWithValue("p" & (conditions.Count - 1), pair.Substring(separator + 1).Trim())
                Next
                If conditions.Count = 0 Then Return Nothing

                command.Connection = connection
                command.CommandText = "select memberid from members where " & String.Join(" and ", conditions) & " limit 2"
                connection.Open()
                Dim found As New List(Of String)
                Using reader As NpgsqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        found.Add(reader.GetString(0))
                    End While
                End Using
                Return If(found.Count = 1, found(0), Nothing)
            End Using
        End Function

    End Class

End Namespace
