Namespace usercontrols
''' <summary>
''' Sets a new password from the mailed link FPR.aspx?e=..&amp;p=..&amp;vi=..&amp;vt=.. (p is the single-use reset
''' identifier) and then sends the member to ForgotPasswordResetComplete.aspx with the same values.
''' Messages go through CustomBusinessValidator to the page's ValidationSummary.
''' </summary>
Public Class PasswordResetUserControl
    Inherits UserControlBase

#Region "Webforms controls"
    Protected WithEvents InstructionLabel As Generic.Foundation.WebControls.Label
    Protected WithEvents NewPasswordLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents NewPasswordTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents NewPasswordRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator
    Protected WithEvents ConfirmPasswordLabel As Generic.Foundation.WebControls.FieldLabel
    Protected WithEvents ConfirmPasswordTextBox As Generic.Foundation.WebControls.TextBox
    Protected WithEvents ConfirmPasswordRequiredFieldValidator As Generic.Foundation.WebControls.RequiredFieldValidator
    Protected WithEvents CustomBusinessValidator As Generic.Foundation.WebControls.BusinessValidator
    Protected WithEvents SubmitButton As Generic.Foundation.WebControls.Button
#End Region

    ''' <summary>
    ''' The checks stop at the first failure: the mismatch, then the strength, then the reset
    ''' itself. So ResetPassword is called only for a password that passed both earlier checks.
    ''' </summary>
    Private Sub SubmitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubmitButton.Click
        ' Returns when a required-field validator has failed, so empty boxes never reach the
        ' checks below.
        If Not Page.IsValid Then
            Return
        End If
        Dim newPassword As String = NewPasswordTextBox.Text
        ' Neither box is trimmed, so a trailing blank in only one of them makes the two differ.
        If newPassword <> ConfirmPasswordTextBox.Text Then
            CustomBusinessValidator.Fail(ExceptionMessages.PasswordConfirmationDoesNotMatch)
        ElseIf Not Business.Customer.PasswordIsStrong(newPassword) Then
            CustomBusinessValidator.Fail(ExceptionMessages.InvalidNewPassword)
        ElseIf Not Business.Customer.ResetPassword(QueryValue("p"), newPassword) Then
            CustomBusinessValidator.Fail("This password reset link is no longer valid. Please request a new one.")
        Else
            ' Each value is URL-encoded again because QueryValue returns decoded text. A value
            ' missing from the link travels on as an empty parameter, for example "&vi=".
            Redirect("ForgotPasswordResetComplete.aspx?e=" & HttpUtility.UrlEncode(QueryValue("e")) &
                     "&p=" & HttpUtility.UrlEncode(QueryValue("p")) &
                     "&vi=" & HttpUtility.UrlEncode(QueryValue("vi")) &
                     "&vt=" & HttpUtility.UrlEncode(QueryValue("vt")))
        End If
    End Sub

    ''' <summary>The query-string value, or "" when absent.</summary>
    Private Function QueryValue(ByVal name As String) As String
        ' Nothing becomes "", so the checks and the link built above get an empty string rather
        ' than Nothing for a parameter that is absent.
        Return If(Request.QueryString(name), String.Empty)
    End Function

End Class
End Namespace
