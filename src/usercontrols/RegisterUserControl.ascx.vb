Imports Generic.Foundation.WebControls
Imports TIMSS.Common
Imports TIMSSSSO.Business

Namespace usercontrols
Public Class RegisterUserControl
    Inherits UserControlBase

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region "Constants"
    Public Const COOKIE_NAME As String = "SSO"
#End Region

    ''' <summary>
    ''' Runs on every request, postbacks included. It gives the email validator its pattern from
    ''' Customer.ReturnEmailRegEx, puts the initial focus on the email box, registers the
    ''' username-defaulting script and decides whether the extra fields are shown.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EmailRegularExpressionValidator.ValidationExpression = Customer.ReturnEmailRegEx

        Page.Form.DefaultFocus = EmailTextBox.ClientID
        BuildScriptToDefaultTheUsername()
        SetExtraFieldsDisplayOnOrOff()
    End Sub

    Private Sub SetExtraFieldsDisplayOnOrOff()
        ' The QA switch needs both conditions: the query string must carry notimss=true and the
        ' configured Version must be "development".
        Dim IsConfiguredForQA As Boolean = (Request.QueryString("notimss") = "true" AndAlso ServiceLocator.ConfigurationHandler.Read("Version") = "development")
        ' The extra fields are hidden when the QA switch is on, or when
        ' TIMSSIntegration_CreateCustomer is anything other than the exact string "true". For
        ' example, a missing setting or "True" both hide them.
        If IsConfiguredForQA OrElse ServiceLocator.ConfigurationHandler.Read("TIMSSIntegration_CreateCustomer") <> "true" Then
            ExtraFieldsPlaceHolder.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Emits a client function that copies the email value into the username box, but only when
    ''' both elements exist and the username is still empty. The function is wired to the username
    ''' box's focus event.
    ''' </summary>
    Private Sub BuildScriptToDefaultTheUsername()
        Dim currentPage As BasePage = CType(Page, BasePage)

        Dim newLine As String = Environment.NewLine
        Dim userNameTextBoxReference As String = "document.getElementById('" & UsernameTextBox.ClientID & "' )"
        Dim userNameTextBoxValueReference As String = "document.getElementById('" & UsernameTextBox.ClientID & "' ).value"
        Dim emailTextBoxReference As String = "document.getElementById('" & EmailTextBox.ClientID & "' )"
        Dim emailTextBoxValueReference As String = "document.getElementById('" & EmailTextBox.ClientID & "' ).value"

        ' Both element ids come from ClientID, so the script still finds the boxes when the
        ' control is nested inside naming containers.
        currentPage.ClientScriptBlocks("defaultTheUsername") = "function defaultTheUsername() " & newLine & _
                    "{" & newLine & _
                    "if (" & userNameTextBoxReference & "!= null && " & emailTextBoxReference & "!= null && " & userNameTextBoxValueReference & " == '')" & newLine & _
                    "{" & newLine & _
                    userNameTextBoxValueReference & " = " & emailTextBoxValueReference & ";" & newLine & _
                    "}" & newLine & _
                    "}"

        UsernameTextBox.Attributes.Add("onfocus", "defaultTheUsername()")
    End Sub

    ''' <summary>
    ''' Returns to the login page, carrying over the current query string without any CID entry.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Redirect("Login.aspx?" & GetParseQueryString)
    End Sub

    ''' <summary>
    ''' Request("CID") looks across the whole request collection, not only the query string. When it
    ''' finds nothing, the raw query string is returned unchanged.
    ''' </summary>
    Private Function GetParseQueryString() As String
        Dim queryStrings As String() = Nothing
        Dim parseQueryString As String = String.Empty
        If Not Request("CID") Is Nothing Then
            queryStrings = Request.QueryString.ToString().Split("&"c)
            For index As Integer = 0 To queryStrings.Length - 1
                Dim nonCIDQueryString As String = queryStrings(index)
                ' The CID test ignores case, so "cid=" entries are dropped as well. For example,
                ' "a=1&CID=x&b=2" becomes "a=1&b=2".
                If Not nonCIDQueryString.StartsWith("CID=", StringComparison.OrdinalIgnoreCase) Then
                    If Not String.IsNullOrEmpty(parseQueryString) Then
                        parseQueryString &= "&" & nonCIDQueryString
                    Else
                        parseQueryString = nonCIDQueryString
                    End If
                End If
            Next
            Return parseQueryString
        End If
        Return Request.QueryString.ToString()
    End Function
    ''' <summary>
    ''' The checks run in a fixed order, and only the first failure is reported through
    ''' CustomBusinessValidator.Fail. The user-name lookup in the data store happens only after
    ''' every local format and strength check has passed.
    ''' </summary>
    Private Sub SubmitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubmitButton.Click
        If Page.IsValid Then
            If PasswordTextBox.Text <> ConfirmPasswordTextBox.Text Then
                CustomBusinessValidator.Fail(ExceptionMessages.PasswordConfirmationDoesNotMatch)
                Return
            End If
            If Not Customer.IsValidEmail(EmailTextBox.Text) Then
                CustomBusinessValidator.Fail(ExceptionMessages.InvalidEmailAddress)
                Return
            End If
            If Not Customer.UserNameIsStrong(UsernameTextBox.Text.Trim) Then
                CustomBusinessValidator.Fail(ExceptionMessages.InvalidUserNameText)
                Return
            End If
            If Not Customer.PasswordIsStrong(PasswordTextBox.Text) Then
                CustomBusinessValidator.Fail(ExceptionMessages.InvalidNewPassword)
                Return
            End If

            If (Customer.UserNameExists(UsernameTextBox.Text)) Then
                CustomBusinessValidator.Fail(ExceptionMessages.UserNameAlreadyExists)
                Return
            End If

            ' On success the vendor link is stored before login. The cast requires the hosting
            ' page to derive from LoginUserBase.
            If Customer.RegisterNewUser(UsernameTextBox.Text, PasswordTextBox.Text, EmailTextBox.Text, FirstNameTextBox.Text, LastNameTextBox.Text, Association.GetDefault.Name) Then
                CreateVendorCustomerIdForPersonify()
                CType(Page, LoginUserBase).LoginUser(UsernameTextBox.Text, PasswordTextBox.Text, False)
            Else
                CustomBusinessValidator.Fail(ExceptionMessages.UnableToProcessPasswordReset)
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only when a CID value is present. The value is HTML-decoded, then decrypted, and the
    ''' result is recorded against the new user name with the status "SSO-Actived".
    ''' </summary>
    Private Sub CreateVendorCustomerIdForPersonify()
        If Not Request("CID") Is Nothing Then
            Dim customerId As String = Encryption.Decrypt(Server.HtmlDecode(Request("cid")))
            Vendor.SetTIMSSCustomerIdentifier(UsernameTextBox.Text, customerId, "SSO-Actived")
        End If
    End Sub

    ''' <summary>
    ''' Any failure while reading vi and vt, parsing vi or loading the vendor sends the user to the
    ''' default association. Because that redirect ends the response, the token check below runs
    ''' only after a successful load.
    ''' </summary>
    Private Sub CheckVendorToken()
        Dim currentVendor As New Vendor()
        Dim vendorToken As String = Nothing
        Try
            Dim vendorIdentifierString As String = Request.QueryString("vi")
            vendorToken = Request.QueryString("vt")

            Dim parsedVendorIdentifier As Integer = Integer.Parse(vendorIdentifierString)

            currentVendor.Load(parsedVendorIdentifier)
        Catch ex As Exception
            SendToAssociation()
        End Try

        If Not currentVendor.IsValidToken(vendorToken) Then
            SendToAssociation()
        End If
    End Sub

    Private Sub SendToAssociation()
        Dim defaultAssociation As Association = Association.GetDefault
        Response.Redirect(defaultAssociation.DefaultUrl, True)
    End Sub

    ''' <summary>
    ''' The vt token is decrypted by the vendor given in vi, and its URL-decoded value becomes the
    ''' return address. The customer token is encrypted by that same vendor and appended as the ct
    ''' parameter.
    ''' </summary>
    Private Sub SendToVendor(ByVal customerToken As String)
        Dim vendorToken As String = Request.QueryString("vt")

        Dim currentVendor As New Vendor()
        currentVendor.Load(VendorIdentifier)

        Dim decryptedVendorToken As Token = currentVendor.Decrypt(vendorToken)
        Dim vendorUrl As String = Server.UrlDecode(decryptedVendorToken.Value)

        Dim newToken As New Token(customerToken)
        Dim encryptedCustomerToken As String = currentVendor.Encrypt(newToken)

        Response.Redirect(GenerateUrl(vendorUrl, encryptedCustomerToken), True)
    End Sub

    ''' <summary>
    ''' Integer.Parse throws when vi is missing or not numeric, so callers need a valid vi in the
    ''' query string.
    ''' </summary>
    Private ReadOnly Property VendorIdentifier() As Integer
        Get
            Dim vendorIdentifierString As String = Request.QueryString("vi")
            Dim parsedVendorIdentifier As Integer = Integer.Parse(vendorIdentifierString)
            Return parsedVendorIdentifier
        End Get
    End Property

    ''' <summary>
    ''' A URL that already contains "?" gets "&amp;ct=", and any other URL gets "?ct=". For example,
    ''' "page.aspx?x=1" becomes "page.aspx?x=1&amp;ct=…" and "page.aspx" becomes "page.aspx?ct=…".
    ''' </summary>
    Private Function GenerateUrl(ByVal vendorUrl As String, ByVal encryptedCustomerToken As String) As String
        Dim tokenParameter As String

        If vendorUrl.IndexOf("?") <> -1 Then
            tokenParameter = "&ct="
        ElseIf vendorUrl.EndsWith("?") Then
            tokenParameter = "ct="
        Else
            tokenParameter = "?ct="
        End If

        Return vendorUrl + tokenParameter + encryptedCustomerToken
    End Function
End Class
End Namespace
