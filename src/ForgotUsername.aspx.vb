' Serves the forgot-username page, which does no work of its own on load and only changes how the
' finished HTML is written out.
Imports Telerik.Web.UI
Imports Generic.Foundation.WebControls
Public Class ForgotUsername
    Inherits PageBase

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "PageEvents"


#Region "Page_Init"
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub
#End Region

#Region "Page_Load"
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    End Sub
#End Region

#Region "buttons"
#End Region


#End Region

    Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)
        Dim htmlString As String

        Dim stringWriter As New System.IO.StringWriter
        MyBase.Render(New System.Web.UI.HtmlTextWriter(stringWriter))
        htmlString = stringWriter.ToString
        ' The base class renders the whole page into a string first, so the viewport tag can be
        ' inserted after the opening head tag. The match is exact, so a head tag that has
        ' attributes or different casing is left unchanged.
        htmlString = htmlString.Replace("<head>", "<head><meta name=""viewport"" content=""initial-scale=1"">")

        writer.Write(htmlString)
    End Sub


End Class
