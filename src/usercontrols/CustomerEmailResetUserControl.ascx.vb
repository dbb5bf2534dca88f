Imports System.Web.UI

Namespace usercontrols
Public Class CustomerEmailResetUserControl
    Inherits UserControlBase

#Region "Webforms controls"
    Protected WithEvents InstructionLabel As Generic.Foundation.WebControls.Label
    Protected WithEvents SubmitButton As Generic.Foundation.WebControls.Button
    Protected WithEvents CancelButton As Generic.Foundation.WebControls.Button
    Protected WithEvents PasswordRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator
    Protected WithEvents ConfirmPasswordRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator
    Protected WithEvents PasswordMatchValidator As Generic.Foundation.WebControls.BusinessValidator
    Protected WithEvents CustomBusinessValidator As Generic.Foundation.WebControls.BusinessValidator
    Protected WithEvents NewEmailLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents NewEmailTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents ConfirmEmailLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents ConfirmPasswordEmailBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents ConfirmEmailTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents CurrentEmailLabel As Generic.Foundation.WebControls.FieldLabel
#End Region

#Region "Web Form Designer Generated Code"
    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' A plain field, not kept in view state, so it holds a value only for the current request; the
    ''' hosting page must set CurrentEmail on every request, postbacks included, before the submit
    ''' handler reads it.
    ''' </summary>
    Dim _CurrentEmail As String

    Public Property CurrentEmail As String
        Get
            Return _CurrentEmail
        End Get
        Set(value As String)
            _CurrentEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Only changes the displayed text, prefixed with "Current Email Address: "; it does not set
    ''' CurrentEmail, which the submit handler uses to find the customer.
    ''' </summary>
    Public WriteOnly Property EmailLabel As String
        Set(ByVal value As String)
            CurrentEmailLabel.Text = "Current Email Address: " & value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub SubmitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubmitButton.Click
        ' Checks run in order and the first failure reports through a validator and stops: the two
        ' emails must match, have a valid format and not already belong to an account.
        If Page.IsValid Then
            If NewEmailTextBox.Text <> ConfirmEmailTextBox.Text Then
                ' The mismatch is reported through PasswordMatchValidator even though it compares
                ' the two email boxes.
                PasswordMatchValidator.Fail(ExceptionMessages.EmailConfirmationDoesntMatch)
            ElseIf Not Business.Customer.IsValidEmail(NewEmailTextBox.Text) Then
                CustomBusinessValidator.Fail(ExceptionMessages.InvalidEmailAddress)
            ElseIf Business.Customer.EmailAddressExists(NewEmailTextBox.Text) Then
                CustomBusinessValidator.Fail(ExceptionMessages.EmailAlreadyExists)
            Else
                Dim cust As Business.Customer = New Business.Customer
                Dim msg As String = Nothing
                ' The customer is found by the current email so that its UserName can be passed to
                ' UpdateEmail.
                cust.LoadByEmailAddress(_CurrentEmail)
                If Business.Customer.UpdateEmail(cust.UserName, NewEmailTextBox.Text, "SSO", msg) Then
                    ' On success the user is sent to the application's Login.aspx with the whole
                    ' query string kept, CID included.
                    Response.Redirect(Request.ApplicationPath & "/Login.aspx?" & Request.QueryString.ToString)
                Else
                    ' Whatever text is in msg after the call is shown after a line break beneath
                    ' the standard failure message.
                    CustomBusinessValidator.Fail(ExceptionMessages.UnableToProcessEmailReset & "<br>" & msg)
                End If
            End If
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Unlike the account control's cancel, this keeps the query string unchanged, including
        ' any CID pair.
        Redirect("Login.aspx?" & Request.QueryString.ToString)
    End Sub

End Class
End Namespace
