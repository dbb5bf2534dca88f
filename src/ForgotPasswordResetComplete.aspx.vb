''' <summary>
''' Ends the password reset flow. Page_Load keeps the e and p query values in fields and builds the
''' login link, carrying vi and vt through; for example, vi=3 and vt=x give
''' login.aspx?vi=3&amp;vt=x.
''' </summary>
Public Class ForgotPasswordResetComplete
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

    Dim vendorInfo As String = Nothing
    Dim customerEmailAddress As String = Nothing
    Dim resetPasswordIdentifier As String = Nothing

    ''' <summary>
    ''' A missing query value reads as empty.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        customerEmailAddress = Request.QueryString("e")
        resetPasswordIdentifier = Request.QueryString("p")
        vendorInfo = "?vi=" & Request.QueryString("vi") + "&vt=" + Request.QueryString("vt")
        LoginHyperLink.NavigateUrl = "login.aspx" & vendorInfo
    End Sub

#End Region

End Class
