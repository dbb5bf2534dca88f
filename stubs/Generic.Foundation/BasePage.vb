' Stand-in for Generic.Foundation's BasePage and PageBase: a page that renders the script blocks set through
' ClientScriptBlocks(key), can send no-cache headers and redirects ending the response.
Imports System.Web
Imports System.Web.UI

Namespace Global.Generic.Foundation.WebControls

    Public Class BasePage
        Inherits System.Web.UI.Page

        Private ReadOnly _scriptBlocks As New Dictionary(Of String, String)

        ''' <summary>Script (without script tags) rendered in the page's form, one block per key.</summary>
        Public Property ClientScriptBlocks(key As String) As String
            Get
                Dim script As String = Nothing
                _scriptBlocks.TryGetValue(key, script)
                Return script
            End Get
            Set(value As String)
                If value Is Nothing Then
                    _scriptBlocks.Remove(key)
                Else
                    _scriptBlocks(key) = value
                End If
            End Set
        End Property

        Public Shared Sub RenderNoCachingHeaders()
            Dim response As HttpResponse = HttpContext.Current.Response
            response.Cache.SetCacheability(HttpCacheability.NoCache)
            response.Cache.SetNoStore()
            response.Cache.SetExpires(DateTime.UtcNow.AddYears(-1))
        End Sub

        Protected Sub Redirect(url As String)
            Response.Redirect(url, True)
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            For Each block As KeyValuePair(Of String, String) In _scriptBlocks
                ClientScript.RegisterClientScriptBlock(GetType(BasePage), block.Key, block.Value, True)
            Next
        End Sub

    End Class

    Public Class PageBase
        Inherits BasePage
    End Class

End Namespace
