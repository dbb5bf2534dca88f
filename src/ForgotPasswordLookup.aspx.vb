' Lets a user look up the email on their account before asking for a password reset. Page_Load
' always starts with the lookup control shown and the reset control hidden. On postback,
' Page_PreRender runs after the controls' events and swaps in the reset control when the lookup
' found an email.
Imports Telerik.Web.UI
Imports Generic.Foundation.WebControls
Imports TIMSSSSO.Web.usercontrols
Public Class ForgotPasswordLookup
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
        ForgotPasswordUserControl1.Visible = False
        LookUpEmailUserControl1.Visible = True
    End Sub
#End Region

#Region "Page_PreRender"
    Private Sub Page_PreRender(sender As Object, e As System.EventArgs) Handles Me.PreRender
        If Page.IsPostBack = True Then
            ' An empty CustomerEmail after a postback counts as a failed lookup, so the lookup
            ' control stays visible and shows the not-found message.
            If LookUpEmailUserControl1.CustomerEmail <> "" Then
                ForgotPasswordUserControl1.Visible = True
                LookUpEmailUserControl1.Visible = False
                ' The found address is fixed, so the reset link can only go to that address.
                ForgotPasswordUserControl1.EnableEmailChange = False
                ForgotPasswordUserControl1.ResetEmailAddress = LookUpEmailUserControl1.CustomerEmail
                ForgotPasswordUserControl1.InstructionLabelText = "If you are able to access email at this address and would like a password reset link sent there, please click ""Send Reset Password"" to continue." & vbCrLf & "If this email data is no longer valid for you, please call customer service."

            Else
                LookUpEmailUserControl1.InstructionLabelText = "The Member ID you have entered is not found, please contact customer service."
            End If
        End If
    End Sub
#End Region

#Region "buttons"
#End Region


#End Region

End Class
