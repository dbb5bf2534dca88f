Namespace usercontrols
''' <summary>
''' Sends the password-reset mail for an e-mail address (typed in, or handed in by the page) and says
''' whether it was sent.
''' </summary>
Public Class ForgotPasswordUserControl
    Inherits UserControlBase

#Region "Webforms controls"
    Protected WithEvents InstructionLabel As Generic.Foundation.WebControls.Label
    Protected WithEvents EmailLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents EmailTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents EmailRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator
    Protected WithEvents SendButton As Generic.Foundation.WebControls.Button
    Protected WithEvents ResultLabel As Generic.Foundation.WebControls.Label
#End Region

    Public Property InstructionLabelText() As String
        Get
            Return InstructionLabel.Text
        End Get
        Set(ByVal value As String)
            InstructionLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Lets the host page pre-fill the box. Reading it gives the raw, untrimmed text, whereas
    ''' SendButton_Click trims the text before using it.
    ''' </summary>
    Public Property ResetEmailAddress() As String
        Get
            Return EmailTextBox.Text
        End Get
        Set(ByVal value As String)
            EmailTextBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' False makes the e-mail box read-only (the address came from elsewhere).
    ''' </summary>
    Public WriteOnly Property EnableEmailChange As Boolean
        Set(ByVal value As Boolean)
            EmailTextBox.ReadOnly = Not value
        End Set
    End Property

    Private Sub SendButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendButton.Click
        Dim email As String = If(EmailTextBox.Text, String.Empty).Trim()
        If email = String.Empty Then
            ResultLabel.Text = "Please enter your e-mail address."
        ElseIf Business.Customer.SendPasswordReset(email, Request.QueryString("vi"), Request.QueryString("vt")) Then
            ' The address is HTML-encoded because a Label writes its Text as markup; a typed "<b>"
            ' would otherwise render as a tag.
            ResultLabel.Text = "A password reset link has been sent to " & Server.HtmlEncode(email) & "."
        Else
            ' SendPasswordReset returns only a Boolean, so this one message covers both an unknown
            ' address and a failed send.
            ResultLabel.Text = "The e-mail address " & Server.HtmlEncode(email) & " was not found, or the mail could not be sent. Please contact customer service."
        End If
        ' This is set on every click, so the label always shows the outcome of the latest attempt.
        ResultLabel.Visible = True
    End Sub

End Class
End Namespace
