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
    ''' All four query values must be present; a missing key returns Nothing and the ToString call
    ''' throws.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        customerEmailAddress = Request.QueryString("e").ToString()
        resetPasswordIdentifier = Request.QueryString("p").ToString()
        ' With vi=12 and vt=abc this gives "?vi=12&vt=abc", which the login link carries forward.
        vendorInfo = "?vi=" & Request.QueryString("vi").ToString() + "&vt=" + Request.QueryString("vt").ToString()
        LoginHyperLink.NavigateUrl = "login.aspx" & vendorInfo
    End Sub

#End Region

End Class
