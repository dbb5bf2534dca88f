''' <summary>
''' The messages the pages and the web service show to members and vendors.
''' </summary>
Public NotInheritable Class ExceptionMessages

    ''' <summary>
    ''' Private so that no instance can be made; the class is only a holder for its constants.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Const AccessDenied As String = "Access denied: the vendor's credentials are wrong or the vendor is not granted this web service."
    ''' <summary>
    ''' PasswordResetUserControl shows this when Business.Customer.PasswordIsStrong rejects the new
    ''' password. The rule itself lives in that method; this text only describes it.
    ''' </summary>
    Public Const InvalidNewPassword As String = "The password must be at least 8 characters long and contain at least one letter and one digit."
    Public Const InvalidUserNameText As String = "The user name must be 4 to 50 characters long and may contain only letters, digits and the characters . _ @ -"
    Public Const InvalidEmailAddress As String = "The e-mail address is not valid."
    Public Const EmailAlreadyExists As String = "The e-mail address is already in use."
    Public Const EmailConfirmationDoesntMatch As String = "The e-mail address and its confirmation do not match."
    ''' <summary>
    ''' PasswordResetUserControl checks this first, before the strength test, so a mismatch is
    ''' reported even when both passwords are weak.
    ''' </summary>
    Public Const PasswordConfirmationDoesNotMatch As String = "The password and its confirmation do not match."
    Public Const UserNameAlreadyExists As String = "The user name is already in use."
    Public Const UnableToProcessPasswordReset As String = "Unable to process your request. Please try again later."
    Public Const UnableToProcessEmailReset As String = "Unable to change the e-mail address."
    ''' <summary>
    ''' These three messages differ only in the field that cannot be updated: the user name, the
    ''' e-mail or the password. Each applies when one e-mail address matches several customers.
    ''' </summary>
    Public Const DuplicateEmailOnUpdateUserName As String = "More than one customer has this e-mail address; the user name cannot be updated by e-mail."
    Public Const DuplicateEmailOnUpdateEmail As String = "More than one customer has this e-mail address; the e-mail cannot be updated by e-mail."
    Public Const DuplicateEmailOnUpdatePassword As String = "More than one customer has this e-mail address; the password cannot be updated by e-mail."

End Class
