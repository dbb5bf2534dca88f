Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports sysCrypto = System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports TIMSSSSO.Business
Imports System.Net.Mail
Imports System.Configuration
Partial Public MustInherit Class SSOVendorEmail
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Data access object whose GetEmailAddress result btnSend_Click uses as the message's sender
    ''' address.
    ''' </summary>
    Dim oSSODataAccess As New SSODataAccess
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Only on the first load, the To box is prefilled from an EmailAddress value in the
            ' request, so later postbacks keep whatever the user typed.
            If (Request("EmailAddress") IsNot Nothing) AndAlso Not IsPostBack Then
                txtTo.Text = Request("EmailAddress")
            End If
            If (Not IsPostBack) Then
                ' Remembers the page the user came from; btnCancel_Click redirects back to it.
                Session("emailpagerefferer") = Request.UrlReferrer()
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    'NOTE: The following placeholder declaration is required by the web designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim to_email As String
        Using mailclient As New System.Net.Mail.SmtpClient
            to_email = oSSODataAccess.GetEmailAddress()
            to_email = Trim(to_email)
            ' VB's Trim turns Nothing into an empty string, so a blank or missing stored address
            ' falls back to the fixed address.
            If to_email = "" OrElse to_email Is Nothing Then
                to_email = "ssoadmin@vendor.example"
            End If
            mailclient.Host = System.Configuration.ConfigurationManager.AppSettings.Item("EmailServer")
            ' SmtpClient.Send takes the sender first, so to_email is the From address and
            ' txtTo.Text is the recipient.
            mailclient.Send(to_email, txtTo.Text, txtSubject.Text, txtMessage.Text)
        End Using
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Response.Redirect(Convert.ToString(Session("emailpagerefferer")))
    End Sub

    Public Function isValidEmail(strEmail As String) As Boolean
        Dim strRegex As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        Dim reEmail As Regex = New Regex(strRegex)
        If reEmail.IsMatch(strEmail) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub txtTo_TextChanged(sender As Object, e As EventArgs) Handles txtTo.TextChanged
        Dim strScript As String = "<script>alert('Invalid Email Address');</Script>"
        Dim strEmail As String = txtTo.Text
        If isValidEmail(strEmail)=False Then
            ' Queues a browser alert for the response; the fixed "onChange" key means it is
            ' registered at most once per request.
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "onChange", strScript)
        End If
    End Sub

End Class
