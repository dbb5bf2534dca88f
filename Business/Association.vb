''' <summary>
''' The association that runs the SSO site; its default URL is where a visitor with a bad vendor
''' identifier or token is sent.
''' </summary>
Public Class Association

    Public Property Name As String
    Public Property DefaultUrl As String

    Public Shared Function GetDefault() As Association
        Dim rows As DataTable = Db.Query("select name, defaulturl from association where isdefault order by id limit 1")
        If rows.Rows.Count = 0 Then
            Throw New ApplicationException("No default association is configured.")
        End If
        Return New Association With {.Name = CStr(rows.Rows(0)("name")), .DefaultUrl = CStr(rows.Rows(0)("defaulturl"))}
    End Function

End Class
