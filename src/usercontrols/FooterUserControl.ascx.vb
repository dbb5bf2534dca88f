Namespace usercontrols
Public Class FooterUserControl
    Inherits System.Web.UI.UserControl

#Region "Web Form Designer Generated Code"
    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents VersionLabel As Generic.Foundation.WebControls.Label
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetVersionOnPage()
    End Sub

    Private Sub SetVersionOnPage()
        If Not IsPostBack Then
            VersionLabel.Text = "Version: " & Business.ServiceLocator.ConfigurationHandler.Read("Version")
        End If
    End Sub

End Class
End Namespace
