Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports TIMSSSSO.Business.ServiceLocator
Imports Telerik.Web.UI
Imports System.Web

Namespace webservice
''' <summary>
''' Webservice for allows Timss Vendors access to the SSO Service.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://TIMSSSSO/webservice")> _
Public Class service
    Inherits System.Web.Services.WebService

#Region " Private Methods "

    ''' <summary>
    ''' Authenticates the vendor.
    ''' </summary>
    ''' <param name="webServiceUri">
    ''' The web service URI.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <exception cref="Exception">
    ''' </exception>
    Private Sub AuthenticateAuthorize(ByVal webServiceUri As String, ByVal vendorUsername As String, ByVal vendorPassword As String)
        If (Not TIMSSSSO.Business.Vendor.AuthenticateAndAuthorizeAccess(vendorUsername, vendorPassword, GetWS_Url(webServiceUri))) Then
            Throw New Exception(ExceptionMessages.AccessDenied)
        End If
    End Sub

    ''' <summary> Determine if Vendor is a modal association vendor. </summary>
    ''' <param name="VendorUserName"> Name of the vendor user. </param>
    ''' <returns> true if model association, false if not. </returns>
    Private Function IsModelAssociation(VendorUserName As String) As Boolean

        'Check if vendorusername is MODELASSOCIATION directly
        If String.Compare(VendorUserName, "MODELASSOCIATION", True) = 0 Then Return True

        'if we still haven't found it,then process Model_Association vendor usernames 
        Dim configModelAssociationVendorUsernames As String = Business.ServiceLocator.ConfigurationHandler.Read("ModelAssociation_VendorUserNames")
        If Not String.IsNullOrEmpty(configModelAssociationVendorUsernames) Then
            If configModelAssociationVendorUsernames.Contains(VendorUserName) Then Return True
        End If

        'Not a Model Association user so return false
        Return False

    End Function
#End Region

#Region "Authentication Methods"

    ''' <summary>
    ''' Verifies that the Customer's token is valid.
    ''' </summary>
    ''' <param name="customerToken">
    ''' The customer token.
    ''' </param>
    ''' <returns>
    ''' Returns the starting web method.
    ''' </returns>
    ''' <remarks>
    ''' Tokens are single use, therefore a new token will be returned if the provided token is valid.
    ''' </remarks>
    <WebMethod(Description:="Verifies that the Customer's token is valid.  Tokens are single use, therefore a new token will be returned if the provided token is valid.")> _
    Public Overridable Function SSOCustomerTokenIsValid(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerToken As String) As SSOCustomerTokenIsValidResult

        AuthenticateAuthorize("/SSOCustomerTokenIsValid", vendorUsername, vendorPassword)

        Dim valid As String
        Dim result As New SSOCustomerTokenIsValidResult

        valid = TIMSSSSO.Business.Customer.IsTokenValid(vendorUsername, customerToken)

        result.Valid = (valid <> Nothing)
        result.NewCustomerToken = valid

        Return result
    End Function

#End Region

#Region "SSO Login Methods"

    ''' <summary>
    ''' Provides the TIMSS CustomerNumber.  Must be called with a valid Customer Token.
    ''' </summary>
    ''' <param name="customerToken">
    ''' The customer token.
    ''' </param>
    ''' <returns>
    ''' The TIMSSC Customer Identifier.
    ''' </returns>
    ''' <remarks>
    ''' The TIMSS CustomerNumber is needed when calling the DataAccess web services to get more customer information.
    ''' This would be normally called by a Vendor who does not have their own identifer for a customer via VendorSSOCustomerIdentifierGet.
    ''' </remarks>
    <WebMethod(Description:="Provides the TIMSS CustomerNumber.  Must be called with a valid Customer Token.  The TIMSS CustomerNumber is needed when calling the DataAccess web services to get more customer information. This would be normally called by a Vendor who does not have their own identifer for a customer via VendorSSOCustomerIdentifierGet.")> _
    Public Overridable Function TIMSSCustomerIdentifierGet(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerToken As String) As TIMSSCustomerIdentifierGetResult

        AuthenticateAuthorize("/TIMSSCustomerIdentifierGet", vendorUsername, vendorPassword)

        Dim result As New TIMSSCustomerIdentifierGetResult

        result.CustomerIdentifier = TIMSSSSO.Business.Vendor.GetTIMSSCustomerIdentifier(vendorUsername, customerToken)

        Return result

    End Function


    <WebMethod(Description:="This allows the TIMSS Vendor to set TIMSS customer ID for SSO Customer.")> _
    Public Overridable Function TIMSSCustomerIdentifierSet(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal userName As String, ByVal TIMSSCustomerIdentifier As String) As VendorSSOCustomerIdentifierSetResult

        AuthenticateAuthorize("/TIMSSCustomerIdentifierSet", vendorUsername, vendorPassword)

        Dim result As New VendorSSOCustomerIdentifierSetResult
        Dim vendor As New Business.Vendor

        Try

            vendor.Load(vendorUsername)

            TIMSSSSO.Business.Vendor.SetTIMSSCustomerIdentifier(userName, TIMSSCustomerIdentifier, vendor.Name)

            result.CustomerIdentifier = TIMSSCustomerIdentifier

        Catch ex As Exception
            result.Errors = New String() {ex.Message}
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Provides the Vendor's identifier for a customer.  Must be called with a valid Customer Token.
    ''' </summary>
    ''' <param name="customerToken">
    ''' The customer token.
    ''' </param>
    ''' <returns>
    ''' The Vendor's Customer Identifier.
    ''' </returns>
    <WebMethod(Description:="Provides the Vendor's identifier for a customer.  Must be called with a valid Customer Token.")> _
    Public Overridable Function VendorSSOCustomerIdentifierGet(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerToken As String) As VendorSSOCustomerIdentifierGetResult

        AuthenticateAuthorize("/VendorSSOCustomerIdentifierGet", vendorUsername, vendorPassword)

        Dim result As New VendorSSOCustomerIdentifierGetResult

        result.CustomerIdentifier = TIMSSSSO.Business.Vendor.GetCustomerIdentifier(vendorUsername, customerToken)

        Return result

    End Function

    ''' <summary>
    ''' This allows the Vendor to determine how they identify a customer.  The identifier is simply a custom identifier which SSO will associate with this Customer for a particular Vendor.
    ''' </summary>
    ''' <param name="customerToken">
    ''' The customer token.
    ''' </param>
    ''' <param name="VendorsSSOCustomerIdentifier">
    ''' The Vendor's SSO Customer Identifier.
    ''' </param>
    ''' <returns>
    ''' The Vendor's identifier for a customer.
    ''' </returns>
    <WebMethod(Description:="This allows the Vendor to determine how they identify a customer.  The identifier is simply a custom identifier which SSO will associate with this Customer for a particular Vendor.")> _
    Public Overridable Function VendorSSOCustomerIdentifierSet(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerToken As String, ByVal VendorsSSOCustomerIdentifier As String) As VendorSSOCustomerIdentifierSetResult

        AuthenticateAuthorize("/VendorSSOCustomerIdentifierSet", vendorUsername, vendorPassword)

        Dim result As New VendorSSOCustomerIdentifierSetResult
        Dim vendor As New Business.Vendor

        Try

            vendor.Load(vendorUsername)

            TIMSSSSO.Business.Vendor.SetCustomerIdentifier(vendorUsername, customerToken, VendorsSSOCustomerIdentifier, vendor.Name)

            result.CustomerIdentifier = VendorsSSOCustomerIdentifier

        Catch ex As Exception
            result.Errors = New String() {ex.Message}
        End Try

        Return result

    End Function

    ''' <summary>
    ''' The get Web Service Url.
    ''' </summary>
    ''' <param name="theWebMethod">
    ''' The web method.
    ''' </param>
    ''' <returns>
    ''' The web service Url with specific method.
    ''' </returns>
    Private Function GetWS_Url(ByVal theWebMethod As String) As String
        Dim url As String = System.Web.HttpContext.Current.Request.Url.ToString

        If url.Substring(url.Length - 4) = "asmx" Then
            url += theWebMethod
        End If

        Return url
    End Function

    ''' <summary>
    ''' Logs the customer out of SSO.  All Customer Tokens for this Customer will no longer be valid after they log out.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The Vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The Vendor password.
    ''' </param>
    ''' <param name="customerToken">
    ''' The customer token.
    ''' </param>
    ''' <returns>
    ''' The logout result.
    ''' </returns>
    <WebMethod(Description:="This logs the customer out of SSO.  All Customer Tokens for this Customer will no longer be valid after they log out.")> _
    Public Overridable Function SSOCustomerLogout(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerToken As String) As SSOCustomerLogoutResult
        AuthenticateAuthorize("/SSOCustomerLogout", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerLogoutResult

        Business.Customer.LogoutByToken(customerToken)

        Return result


    End Function

    ''' <summary>
    ''' Returns the encrypted Vendor token.  This method allows a Vendor to create a valid token without having to implement Rijndael encryption.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorBlock">
    ''' The vendor block.
    ''' </param>
    ''' <param name="url">
    ''' The url.
    ''' </param>
    ''' <returns>
    ''' The encrypted vendor token.
    ''' </returns>
    <WebMethod(Description:="Returns the encrypted Vendor token.  This method allows a Vendor to create a valid token without having to implement Rijndael encryption.")> _
    Public Overridable Function VendorTokenEncrypt(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal vendorBlock As String, ByVal url As String) As VendorTokenEncryptResult

        AuthenticateAuthorize("/VendorTokenEncrypt", vendorUsername, vendorPassword)

        Dim result As New VendorTokenEncryptResult

        Try

            Dim encryptedToken As String = Generic.Foundation.Cipher.Encrypt(New Business.Token(url).ToString, Generic.Foundation.CipherAlgorithm.Rijndael, vendorPassword, vendorBlock)

            result.VendorToken = encryptedToken

        Catch ex As Exception
            result.Errors = New String() {ex.Message}
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the decrypted Customer token. This method allows a Vendor to decrypt a Customer Token without having to implement Rijndael decryption.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorBlock">
    ''' The vendor block.
    ''' </param>
    ''' <param name="customerToken">
    ''' The customer token.
    ''' </param>
    ''' <returns>
    ''' The decrypted customer token.
    ''' </returns>
    <WebMethod(Description:="Returns the decrypted Customer token. This method allows a Vendor to decrypt a Customer Token without having to implement Rijndael decryption.")> _
    Public Overridable Function CustomerTokenDecrypt(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal vendorBlock As String, ByVal customerToken As String) As CustomerTokenDecryptResult

        AuthenticateAuthorize("/CustomerTokenDecrypt", vendorUsername, vendorPassword)

        Dim result As New CustomerTokenDecryptResult

        Try

            Dim decryptedToken As String = Generic.Foundation.Cipher.Decrypt(customerToken, Generic.Foundation.CipherAlgorithm.Rijndael, vendorPassword, vendorBlock)

            Dim theToken As New Business.Token(decryptedToken)

            result.CustomerToken = theToken.Value

        Catch ex As Exception
            result.Errors = New String() {ex.Message}
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Authenticates a Vendor's credentials and then authorizes their access to a particular web service.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="theVendorUsername">
    ''' The the vendor username.
    ''' </param>
    ''' <param name="theVendorPassword">
    ''' The the vendor password.
    ''' </param>
    ''' <param name="webServiceUri">
    ''' The web service Uri.
    ''' </param>
    ''' <returns>
    ''' The boolean value.
    ''' </returns>
    <WebMethod(Description:="Authenticates a Vendor's credentials and then authorizes their access to a particular web service.")> _
    Public Overridable Function AuthorizeAccess(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal theVendorUsername As String, ByVal theVendorPassword As String, ByVal webServiceUri As String) As AuthorizeAccessResult

        AuthenticateAuthorize("/AuthorizeAccess", vendorUsername, vendorPassword)

        Dim result As New AuthorizeAccessResult

        result.Result = TIMSSSSO.Business.Vendor.AuthenticateAndAuthorizeAccess(theVendorUsername, theVendorPassword, webServiceUri)

        Return result

    End Function

    ''' <summary>
    ''' Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by TIMSS Customer Id.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="TIMSSCustomerId">
    ''' The TIMSS customer Id.
    ''' </param>
    ''' <returns>
    ''' the SSOCustomerGetResult class instance.
    ''' </returns>
    <WebMethod(Description:="Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by TIMSS Customer Id.")> _
    Public Overridable Function SSOCustomerGet(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal TIMSSCustomerId As String) As SSOCustomerGetResult
        AuthenticateAuthorize("/SSOCustomerGet", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerGetResult
        Dim customer As New Business.Customer

        customer.LoadByTIMSSCustomerId(TIMSSCustomerId)

        If Business.Customer.UserNameExists(customer.UserName) Then
            result.UserExists = True
            result.Email = customer.Email
            result.UserName = customer.UserName
            result.DisableAccountFlag = customer.DisableAccountFlag
        Else
            result.UserExists = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by email address.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="EmailAddress">
    ''' The Email Address.
    ''' </param>
    ''' <returns>
    ''' the SSOCustomerGetResult class instance.
    ''' </returns>
    <WebMethod(Description:="Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by email address.")> _
    Public Overridable Function SSOCustomerGetByEmail(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal EmailAddress As String) As SSOCustomerGetResult
        AuthenticateAuthorize("/SSOCustomerGetByEmail", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerGetResult
        Dim customer As New Business.Customer
        Dim UserCount As Integer

        UserCount = 0

        UserCount = Business.Customer.GetEmailAddressCount(EmailAddress)

        If (UserCount = 0) Then
            result.Errors = New String(0) {}
            result.UserExists = False
            result.Errors(0) = "Customer E-mail doesnt exist."
            Return result
        ElseIf (UserCount > 1) Then
            result.Errors = New String(0) {}
            result.UserExists = True
            result.Errors(0) = ExceptionMessages.DuplicateEmailOnUpdateUserName
            Return result
        ElseIf (UserCount = 1) Then
            customer.LoadByEmailAddress(EmailAddress)
            result.UserExists = True
            result.Email = customer.Email
            result.UserName = customer.UserName
            result.DisableAccountFlag = customer.DisableAccountFlag
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by Username.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="UserName">
    ''' The User Name.
    ''' </param>
    ''' <returns>
    ''' the SSOCustomerGetResult class instance.
    ''' </returns>
    <WebMethod(Description:="Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by Username.")> _
    Public Overridable Function SSOCustomerGetByUsername(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal UserName As String) As SSOCustomerGetResult
        AuthenticateAuthorize("/SSOCustomerGetByUsername", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerGetResult
        Dim customer As New Business.Customer

        If (Business.Customer.UserNameExists(UserName)) Then
            customer.Load(UserName)
            result.UserExists = True
            result.Email = customer.Email
            result.UserName = customer.UserName
            result.DisableAccountFlag = customer.DisableAccountFlag
        Else
            result.UserExists = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by Customer Token.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="customerToken">
    ''' The Customer Token.
    ''' </param>
    ''' <returns>
    ''' the SSOCustomerGetResult class instance.
    ''' </returns>
    <WebMethod(Description:="Returns SSO Customer Information. This method allows a Vendor to retrieve SSO customer information by Customer Token.")> _
    Public Overridable Function SSOCustomerGetByCustomerToken(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerToken As String) As SSOCustomerGetResult
        AuthenticateAuthorize("/SSOCustomerGet", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerGetResult
        Dim customer As New Business.Customer

        customer.LoadByCustomerToken(customerToken)

        If (customer.UserName IsNot Nothing AndAlso customer.UserName <> "") Then
            result.UserExists = True
            result.Email = customer.Email
            result.UserName = customer.UserName
            result.DisableAccountFlag = customer.DisableAccountFlag
        Else
            result.UserExists = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to register a Customer with SSO. Return False/Error Collection if fails, True and a new CustomerToken if successful.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="userName">
    ''' The user name.
    ''' </param>
    ''' <param name="emailAddress">
    ''' The email address.
    ''' </param>
    ''' <param name="firstName">
    ''' The firstName.
    ''' </param>
    ''' <param name="lastName">
    ''' The lastName.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Registration result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to register a Customer with SSO. Return False/Error Collection if fails, True and a new CustomerToken if successful.", messageName:="SSOCustomerRegister")> _
    Public Overridable Function SSOCustomerRegister(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal userName As String, ByVal newPassword As String, ByVal emailAddress As String, ByVal firstName As String, ByVal lastName As String) As SSOCustomerRegisterResult
        Return SSOCustomerRegisterLogin(vendorUsername, vendorPassword, userName, newPassword, emailAddress, firstName, lastName, True)
    End Function

    ''' <summary>
    ''' Allows a Vendor to register a Customer with SSO with a random password. Return False/Error Collection if fails, True and a new CustomerToken if successful.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="userName">
    ''' The user name.
    ''' </param>
    ''' <param name="emailAddress">
    ''' The email address.
    ''' </param>
    ''' <param name="firstName">
    ''' The firstName.
    ''' </param>
    ''' <param name="lastName">
    ''' The lastName.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Registration result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to register a Customer with SSO. Return False/Error Collection if fails, True and a new CustomerToken if LoginNeeded Parameter is True.", messageName:="SSOCustomerRegisterWithRandomPassword")> _
    Public Overridable Function SSOCustomerRegisterWithRandomPassword(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal userName As String, ByVal newPassword As String, ByVal emailAddress As String, ByVal firstName As String, ByVal lastName As String, ByVal SSOCustomerTokenNeeded As Boolean) As SSOCustomerRegisterResult
        Dim customerRegResult As SSOCustomerRegisterResult

        customerRegResult = SSOCustomerRegisterLogin(vendorUsername, vendorPassword, userName, newPassword, emailAddress, firstName, lastName, SSOCustomerTokenNeeded)

        If customerRegResult.Result Then
            Dim vendor As New Business.Vendor
            vendor.Load(vendorUsername)

            If Not TIMSSSSO.Business.Customer.SendRandomPasswordReset(emailAddress, userName, vendor.Identifier.ToString, String.Empty) Then
                customerRegResult.Errors = New String() {"SSO Login created successfully, however unable to send reset password mail on random password generation"}
            End If
        End If

        Return customerRegResult

    End Function


    ''' <summary>
    ''' Allows a Vendor to register a Customer with SSO. Return False/Error Collection if fails, True and a new CustomerToken if LoginNeeded Parameter is True.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="userName">
    ''' The user name.
    ''' </param>
    ''' <param name="emailAddress">
    ''' The email address.
    ''' </param>
    ''' <param name="firstName">
    ''' The firstName.
    ''' </param>
    ''' <param name="lastName">
    ''' The lastName.
    ''' </param>
    ''' <param name="SSOCustomerTokenNeeded">
    ''' Flag to decide if customer token is to be generated and returned in result.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Registration result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to register a Customer with SSO. Return False/Error Collection if fails, True and a new CustomerToken if LoginNeeded Parameter is True.", messageName:="SSOCustomerRegisterLogin")> _
    Public Overridable Function SSOCustomerRegisterLogin(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal userName As String, ByVal newPassword As String, ByVal emailAddress As String, ByVal firstName As String, ByVal lastName As String, ByVal SSOCustomerTokenNeeded As Boolean) As SSOCustomerRegisterResult
        AuthenticateAuthorize("/SSOCustomerRegister", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerRegisterResult


        If (Not Business.Customer.IsValidEmail(emailAddress)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Email Address invalid."
            Return result
        End If

        If (Not Business.Customer.UserNameIsStrong(userName)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidUserNameText
            Return result
        End If

        If (Not Business.Customer.PasswordIsStrong(newPassword)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidNewPassword
            Return result
        End If

        If Business.Customer.UserNameExists(userName) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Customer username exists."
            Return result
        End If

        If (userName.Trim() = "") Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Invalid UserName."
            Return result
        End If

        Dim vendor As New Business.Vendor
        vendor.Load(vendorUsername)

        If Business.Customer.RegisterNewUser(userName, newPassword, emailAddress, firstName, lastName, vendor.Name) Then

            result.Result = True

            If SSOCustomerTokenNeeded Then
                Dim token As String
                Dim customer As New Business.Customer
                customer.Load(userName)

                customer.CreateNewSession(False)
                token = customer.GenerateCustomerToken(vendor.Identifier)
                result.NewCustomerToken = token

            End If
        Else
            result.Result = False
        End If

        Return result

    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer User Name. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="CustomerEmailAddress">
    ''' The customer email address.
    ''' </param>
    ''' <param name="newUserName">
    ''' The new user name.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer User Name. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdateUserName(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal CustomerEmailAddress As String, ByVal newUserName As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdateUserName", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult
        Dim errorText As String = ""
        Dim UserCount As Integer = 0

        UserCount = Business.Customer.GetEmailAddressCount(CustomerEmailAddress)

        If (UserCount = 0) Then
            result.Errors = New String(0) {}
            result.Result = False
            result.Errors(0) = "Customer E-mail doesnt exist."
            Return result
        ElseIf (UserCount > 1) Then
            result.Errors = New String(0) {}
            result.Result = False
            result.Errors(0) = ExceptionMessages.DuplicateEmailOnUpdateUserName
            Return result
        ElseIf (newUserName.Trim() = "") Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Invalid UserName."
            Return result
        ElseIf (Not Business.Customer.UserNameIsStrong(newUserName.Trim())) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidUserNameText
            Return result
        End If

        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        Dim customer As New Business.Customer
        customer.LoadByEmailAddress(CustomerEmailAddress)

        If Business.Customer.UpdateUserName(customer.UserName, newUserName, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If


        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer Email. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="oldEmailAddress">
    ''' The old email address.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="newEmailAddress">
    ''' The new email address.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer Email. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdateEmail(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal oldEmailAddress As String, ByVal newEmailAddress As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdateEmail", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult
        Dim errorText As String = ""
        Dim UserCount As Integer = 0

        If (Not Business.Customer.IsValidEmail(newEmailAddress)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Email Address invalid."
            Return result
        End If
        UserCount = Business.Customer.GetEmailAddressCount(oldEmailAddress)
        If (UserCount = 0) Then
            result.Errors = New String(0) {}
            result.Result = False
            result.Errors(0) = "Customer E-mail doesnt exist."
            Return result
        ElseIf (UserCount > 1) Then
            result.Errors = New String(0) {}
            result.Result = False
            result.Errors(0) = ExceptionMessages.DuplicateEmailOnUpdateEmail
            Return result
        End If

        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        Dim customer As New Business.Customer
        customer.LoadByEmailAddress(oldEmailAddress)

        If Business.Customer.UpdateEmail(customer.UserName, newEmailAddress, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If


        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer Password. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="CustomerEmailAddress">
    ''' The customer email address.
    ''' </param>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer Password. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdatePassword(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal CustomerEmailAddress As String, ByVal newPassword As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdatePassword", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult
        Dim UserCount As Integer = 0

        If (Not Business.Customer.PasswordIsStrong(newPassword)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidNewPassword
            Return result
        End If

        UserCount = Business.Customer.GetEmailAddressCount(CustomerEmailAddress)

        If (UserCount = 0) Then
            result.Errors = New String(0) {}
            result.Result = False
            result.Errors(0) = "Customer E-mail doesnt exist."
            Return result
        ElseIf (UserCount > 1) Then
            result.Errors = New String(0) {}
            result.Result = False
            result.Errors(0) = ExceptionMessages.DuplicateEmailOnUpdatePassword
            Return result
        End If

        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        Dim customer As New Business.Customer
        customer.LoadByEmailAddress(CustomerEmailAddress)

        If Business.Customer.UpdatePassword(customer.UserName, newPassword, vendor.Name) Then
            result.Result = True
        Else
            result.Result = False
        End If


        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to authenticate a Customer's credentials with SSO.
    ''' </summary>
    ''' <param name="password">
    ''' The password.
    ''' </param>
    ''' <param name="userName">
    ''' The user name.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Authorize Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to authenticate a Customer's credentials with SSO.")> _
    Public Overridable Function SSOCustomerAuthenticate(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal userName As String, ByVal password As String) As SSOCustomerAuthenticateResult
        AuthenticateAuthorize("/SSOCustomerAuthenticate", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerAuthenticateResult

        If Business.Customer.Authenticate(userName, password) Then
            result.Result = True
        Else
            result.Result = False
        End If


        Return result
    End Function

    ''' <summary>
    ''' Delete the Duplicate customer from the SSO DB. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="DuplicateCustomerXML">
    ''' The XML containing DB information associated with the Customer.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Delete Customer Result.
    ''' </returns>
    <WebMethod(Description:="Delete the Duplicate customer from the SSO DB. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSODeleteDuplicateCustomer(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal DuplicateCustomerXML As String) As SSODeleteDuplicateCustomerResult
        AuthenticateAuthorize("/SSODeleteDuplicateCustomer", vendorUsername, vendorPassword)

        Dim result As New SSODeleteDuplicateCustomerResult
        Dim errorText As String = ""
        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        If Business.Customer.DeleteDuplicateCustomer(DuplicateCustomerXML, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If

        Return result

    End Function

    ''' <summary>
    ''' Delete the Anonymized customer from the SSO DB. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="masterCustomerID">
    ''' The Master Customer ID.
    ''' </param>
    ''' <param name="subCustomerId">
    ''' The Sub Customer Id.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Delete Customer Result.
    ''' </returns>
    <WebMethod(Description:="Delete the Anonymized customer from the SSO DB. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSODeleteAnonymizedCustomer(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal masterCustomerID As String, ByVal subCustomerId As String) As SSODeleteAnonymizedCustomerResult
        AuthenticateAuthorize("/SSODeleteAnonymizedCustomer", vendorUsername, vendorPassword)

        Dim result As New SSODeleteAnonymizedCustomerResult
        Dim errorText As String = ""
        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        If Business.Customer.DeleteAnonymizedCustomer(masterCustomerID, subCustomerId, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If

        Return result

    End Function

    ''' <summary>
    ''' Returns SSO Customer related data if customer belong to its vendor.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="username">
    ''' The SSO Customer's user name.
    ''' </param>
    ''' <returns>
    ''' the SSOVendorCustomerResult class instance.
    ''' </returns>
    <WebMethod(Description:="Returns SSO Customer related data if customer belong to its vendor.")> _
    Public Overridable Function SSOCustomerDoesVendorCustomerExist(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal username As String) As SSOVendorCustomerResult
        AuthenticateAuthorize("/SSOCustomerDoesVendorCustomerExist", vendorUsername, vendorPassword)

        Dim result As New SSOVendorCustomerResult

        If Business.Customer.UserNameExists(username) Then
            Dim dtVendorTable As DataTable = Business.Customer.DoesUserBelongToVendor(username, vendorUsername)
            If (dtVendorTable IsNot Nothing AndAlso dtVendorTable.Rows.Count > 0) Then
                Dim drVendorTableRow As DataRow = dtVendorTable.Rows(0)

                result.Username = CStr(drVendorTableRow("UserName"))
                result.Email = CStr(drVendorTableRow("Email"))
                result.VendorCustomerId = CStr(drVendorTableRow("VendorCustomerId"))
                result.VendorUserName = CStr(drVendorTableRow("VendorUserName"))
                result.CustomerId = CStr(drVendorTableRow("CustomerId"))
                result.VendorCustomerAlreadyExist = True
                drVendorTableRow = Nothing
            Else
                result.VendorCustomerAlreadyExist = False
            End If
        Else
            result.VendorCustomerAlreadyExist = False
            result.Errors = New String() {"Customer username does not exist."}
        End If

        Return result

    End Function

    ''' <summary>
    ''' Verifies that the customers credentials are valid. This function returns the TIMSS customer Identifier. 
    ''' </summary>
    ''' <param name="customerPassword">
    ''' The customer password.
    ''' </param>
    ''' <param name="customerUserName">
    ''' The customer user name.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSOCustomerAuthenticateAndGetIdResult class instance.
    ''' </returns>
    <WebMethod(Description:="Verifies that the customers credentials are valid. This function returns the TIMSS customer Identifier. ")> _
    Public Overridable Function CustomerAuthenticateAndGetId(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerUserName As String, ByVal customerPassword As String) As CustomerAuthenticateAndGetCustomerIdResult

        Dim authenticateResults As List(Of TIMSSSSO.Business.Customer.clsAuthenticateAndGetIdResult)

        Dim result As New CustomerAuthenticateAndGetCustomerIdResult

        Dim VendorCustomerId As String = String.Empty

        If IsModelAssociation(vendorUsername) Then Return CustomerAuthenticateAndGetVendorCustomerId(vendorUsername, vendorPassword, customerUserName, customerPassword)

        If (Business.Vendor.AuthenticateAndAuthorizeAccess(vendorUsername, vendorPassword, GetWS_Url("/CustomerAuthenticateAndGetId"))) Then

            authenticateResults = Business.Customer.AuthenticateAndGetId(vendorUsername, vendorPassword, customerUserName, customerPassword)

            For iCounter As Integer = 0 To authenticateResults.Count - 1

                If authenticateResults(iCounter).IsTimssVendor Then
                    VendorCustomerId = authenticateResults(iCounter).VendorCustomerId
                    Exit For
                End If

            Next

            If authenticateResults.Count = 0 Then
                result.Result = False
                result.CustomerId = String.Empty
            Else
                result.Result = True
                result.CustomerId = VendorCustomerId
            End If

        Else
            result.Result = False
            result.CustomerId = String.Empty
            result.Errors = New String() {"Vendor Authentication Failed"}
        End If

        Return result

    End Function

    ''' <summary>
    ''' Verifies that the customers credentials are valid. This function returns the Personify customer Identifier. 
    ''' In addition this method logs, the Login action in database.
    ''' </summary>
    ''' <param name="customerPassword">
    ''' The customer password.
    ''' </param>
    ''' <param name="customerUserName">
    ''' The customer user name.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSOCustomerAuthenticateAndGetIdResult class instance.
    ''' </returns>
    <WebMethod(Description:="Verifies that the customers credentials are valid. This function returns the Personify customer Identifier. In addition this method logs, the Login action in database.")> _
    Public Overridable Function CustomerAuthenticateAndGetCustomerInfo(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerUserName As String, ByVal customerPassword As String, ByVal calledFrom As String) As CustomerAuthenticateAndGetCustomerIdResult

        Dim authenticateResults As List(Of TIMSSSSO.Business.Customer.clsAuthenticateAndGetIdResult)

        Dim result As New CustomerAuthenticateAndGetCustomerIdResult

        Dim VendorCustomerId As String = String.Empty

        If IsModelAssociation(vendorUsername) Then Return CustomerAuthenticateAndGetVendorCustomerId(vendorUsername, vendorPassword, customerUserName, customerPassword)

        If (Business.Vendor.AuthenticateAndAuthorizeAccess(vendorUsername, vendorPassword, GetWS_Url("/CustomerAuthenticateAndGetCustomerInfo"))) Then

            authenticateResults = Business.Customer.AuthenticateAndGetCustomerInfo(vendorUsername, vendorPassword, customerUserName, customerPassword, calledFrom)

            result.Errors = New String(authenticateResults.Count - 1) {}

            For iCounter As Integer = 0 To authenticateResults.Count - 1

                result.Result = authenticateResults(iCounter).LoginSuccessful
                result.Errors(iCounter) = authenticateResults(iCounter).ErrorMessage

                If authenticateResults(iCounter).IsTimssVendor AndAlso (Not String.IsNullOrEmpty(authenticateResults(iCounter).VendorCustomerId)) Then
                    result.CustomerId = authenticateResults(iCounter).VendorCustomerId
                    Exit For
                End If

            Next

        Else
            result.Result = False
            result.CustomerId = String.Empty
            result.Errors = New String() {"Vendor Authentication Failed"}
        End If

        Return result

    End Function

    ''' <summary>
    ''' Verifies that the customers credentials are valid. This function returns the Vendor customer Identifier. 
    ''' </summary>
    ''' <param name="customerPassword">
    ''' The customer password.
    ''' </param>
    ''' <param name="customerUserName">
    ''' The customer user name.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSOCustomerAuthenticateAndGetIdResult class instance.
    ''' </returns>
    <WebMethod(Description:="Verifies that the customers credentials are valid. This function returns the Vendor customer Identifier. ")> _
    Public Overridable Function CustomerAuthenticateAndGetVendorCustomerId(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal customerUserName As String, ByVal customerPassword As String) As CustomerAuthenticateAndGetCustomerIdResult

        Dim authenticateResults As List(Of TIMSSSSO.Business.Customer.clsAuthenticateAndGetIdResult)

        Dim result As New CustomerAuthenticateAndGetCustomerIdResult

        Dim VendorCustomerId As String = String.Empty


        If (Business.Vendor.AuthenticateAndAuthorizeAccess(vendorUsername, vendorPassword, GetWS_Url("/CustomerAuthenticateAndGetVendorCustomerId"))) Then

            authenticateResults = Business.Customer.AuthenticateAndGetId(vendorUsername, vendorPassword, customerUserName, customerPassword)

            For iCounter As Integer = 0 To authenticateResults.Count - 1

                If String.Compare(authenticateResults(iCounter).VendorUserName, vendorUsername, True) = 0 Then
                    VendorCustomerId = authenticateResults(iCounter).VendorCustomerId
                    Exit For
                End If

            Next

            If authenticateResults.Count = 0 Then
                result.Result = False
                result.CustomerId = String.Empty
            Else
                result.Result = True
                result.CustomerId = VendorCustomerId
            End If

        Else
            result.Result = False
            result.CustomerId = String.Empty
            result.Errors = New String() {"Vendor Authentication Failed"}
        End If

        Return result

    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer Email. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="oldEmailAddress">
    ''' The old email address.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="newEmailAddress">
    ''' The new email address.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="TimssCustomerId">
    ''' The Timss customer Id.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer Email. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdateEmailByTimssID(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal oldEmailAddress As String, ByVal newEmailAddress As String, ByVal TimssCustomerId As String) As SSOCustomerUpdateResult

        AuthenticateAuthorize("/SSOCustomerUpdateEmailByTimssID", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult
        Dim errorText As String = ""

        If (Not Business.Customer.IsValidEmail(newEmailAddress)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Email Address invalid."
            Return result
        End If

        If Not Business.Customer.EmailAddressExists(oldEmailAddress) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Customer E-mail doesnt exist."
            Return result

        End If
        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        Dim customer As New Business.Customer
        customer.LoadByTIMSSCustomerId(TimssCustomerId)
        If customer.Email IsNot Nothing AndAlso String.Compare(customer.Email, oldEmailAddress, True) <> 0 Then
            result.Errors = New String() {"Customer E-mail doesnt exist."}
            Return result
        End If

        If Business.Customer.UpdateEmail(customer.UserName, newEmailAddress, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If


        Return result

    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer Email. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="newEmailAddress">
    ''' The new email address.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="UserName">
    ''' The UserName.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer Email. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdateEmailByUserName(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal newEmailAddress As String, ByVal UserName As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdateEmailByUserName", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult
        Dim errorText As String = ""


        If (Not Business.Customer.IsValidEmail(newEmailAddress)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Email Address invalid."
            Return result
        End If


        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        If Business.Customer.UpdateEmail(UserName, newEmailAddress, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If


        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer User Name. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="TimssCustomerId">
    ''' The Timss customer Id.
    ''' </param>
    ''' <param name="newUserName">
    ''' The new user name.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer User Name. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdateUserNameByTimssID(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal newUserName As String, ByVal TimssCustomerId As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdateUserNameByTimssID", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult
        Dim errorText As String = ""

        If (newUserName.Trim() = "") Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Invalid UserName."
            Return result
        ElseIf (Not Business.Customer.UserNameIsStrong(newUserName.Trim())) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidUserNameText
            Return result
        End If

        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        Dim customer As New Business.Customer
        customer.LoadByTIMSSCustomerId(TimssCustomerId)

        If Business.Customer.UpdateUserName(customer.UserName, newUserName, vendor.Name, errorText) Then
            result.Result = True
        Else
            result.Result = False
            result.Errors = New String() {errorText}
        End If


        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer Password. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="TimssCustomerId">
    ''' The Timss customer Id.
    ''' </param>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer Password. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdatePasswordByTimssID(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal TimssCustomerId As String, ByVal newPassword As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdatePasswordByTimssID", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult

        If (Not Business.Customer.PasswordIsStrong(newPassword)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidNewPassword
            Return result
        End If


        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        Dim customer As New Business.Customer
        customer.LoadByTIMSSCustomerId(TimssCustomerId)

        If Business.Customer.UpdatePassword(customer.UserName, newPassword, vendor.Name) Then
            result.Result = True
        Else
            result.Result = False
        End If


        Return result

    End Function

    ''' <summary>
    ''' Allows a Vendor to update SSO Customer Password. Return False/Error Collection if fails, True if successful.
    ''' </summary>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="UserName">
    ''' The UserName.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Update Result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to update SSO Customer Password. Return False/Error Collection if fails, True if successful.")> _
    Public Overridable Function SSOCustomerUpdatePasswordByUserName(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal UserName As String, ByVal newPassword As String) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOCustomerUpdatePasswordByUserName", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult


        If (Not Business.Customer.PasswordIsStrong(newPassword)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidNewPassword
            Return result
        End If

        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        If Business.Customer.UpdatePassword(UserName, newPassword, vendor.Name) Then
            result.Result = True
        Else
            result.Result = False
        End If


        Return result
    End Function


    ''' <summary>
    ''' Send Password Reset EMail based on Email Address. Use this function when EMail Addresses are unique.
    ''' </summary>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="emailAddress">
    ''' The email address.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorIdentifier">
    ''' The vendor identifier.
    ''' </param>
    ''' <param name="vendorToken">
    ''' The vendor token.
    ''' </param>
    ''' <returns>
    ''' The boolean value.
    ''' </returns>
    <WebMethod(Description:="Send Password Reset EMail based on Email Address. Use this function when EMail Addresses are unique.")> _
    Public Overridable Function SSOSendPasswordReset(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal emailAddress As String, ByVal vendorIdentifier As String, ByVal vendorToken As String) As Boolean

        Try
            AuthenticateAuthorize("/SSOSendPasswordReset", vendorUsername, vendorPassword)
        Catch ex As Exception
            Return False
        End Try

        Return Business.Customer.SendPasswordReset(emailAddress, vendorIdentifier, vendorToken)
    End Function

    ''' <summary>
    ''' Send Password Reset EMail based on User Name and Email Address. Use this function if you allow users to share their email addresses.
    ''' </summary>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="emailAddress">
    ''' The email address.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorIdentifier">
    ''' The vendor identifier.
    ''' </param>
    ''' <param name="vendorToken">
    ''' The vendor token.
    ''' </param>
    ''' <returns>
    ''' The boolean value.
    ''' </returns>
    <WebMethod(Description:="Send Password Reset EMail based on User Name and Email Address. Use this function if you allow users to share their email addresses.")> _
    Public Overridable Function SSOSendPasswordResetByUserName(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal UserName As String, ByVal emailAddress As String, ByVal vendorIdentifier As String, ByVal vendorToken As String) As Boolean
        Try
            AuthenticateAuthorize("/SSOSendPasswordResetByUserName", vendorUsername, vendorPassword)
        Catch ex As Exception
            Return False
        End Try

        Return Business.Customer.SendPasswordResetByUserName(emailAddress, UserName, vendorIdentifier, vendorToken)
    End Function

    ''' <summary>
    ''' Allows a Vendor to register a Customer with SSO. Return False/Error Collection if fails, True and a new CustomerToken if successful. Sets Customer's Identifier. 
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="userName">
    ''' The user name.
    ''' </param>
    ''' <param name="newPassword">
    ''' The new password.
    ''' </param>
    ''' <param name="emailAddress">
    ''' The email address.
    ''' </param>
    ''' <param name="masterCustomerId">
    ''' The master Customer Id.
    ''' </param>
    ''' <param name="subCustomerId">
    ''' The sub customer Id.
    ''' </param>
    ''' <param name="AutoLoginUser">
    ''' Auto-Login User.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer Registration result.
    ''' </returns>
    Private Function SSOCustomerRegisterAndSetIdentifier(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal userName As String, ByVal newPassword As String, ByVal emailAddress As String, ByVal masterCustomerId As String, ByVal subCustomerId As Integer, ByVal AutoLoginUser As Boolean) As SSOCustomerRegisterResult
        AuthenticateAuthorize("/SSOCustomerRegisterAndSetIdentifier", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerRegisterResult


        If (Not Business.Customer.IsValidEmail(emailAddress)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Email Address invalid."
            Return result
        End If

        If (Not Business.Customer.UserNameIsStrong(userName)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidUserNameText
            Return result
        End If

        If (Not Business.Customer.PasswordIsStrong(newPassword)) Then
            result.Errors = New String(0) {}
            result.Errors(0) = ExceptionMessages.InvalidNewPassword
            Return result
        End If

        If Business.Customer.UserNameExists(userName) Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Customer username exists."
            Return result
        End If

        If (userName.Trim() = "") Then
            result.Errors = New String(0) {}
            result.Errors(0) = "Invalid UserName."
            Return result
        End If

        Dim vendor As New Business.Vendor
        vendor.Load(vendorUsername)

        If Business.Customer.RegisterNewUserAndSetIdentifier(userName, newPassword, emailAddress, masterCustomerId, subCustomerId, vendor.Name) Then

            If AutoLoginUser Then
                Dim token As String
                Dim customer As New Business.Customer
                customer.Load(userName)

                customer.CreateNewSession(False)
                token = customer.GenerateCustomerToken(vendor.Identifier)

                result.Result = True
                result.NewCustomerToken = token
            End If

        Else
            result.Result = False
        End If

        Return result

    End Function

    ''' <summary>
    ''' Allows a Vendor enable or disable customer account. If DisableFlagValue is True, Account is disabled, if it is False, account is enabled.
    ''' </summary>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="UserName">
    ''' The User name.
    ''' </param>
    ''' <param name="DisableFlagValue">
    ''' The Boolean Value which disables the SSO Customer account if its value is True.
    ''' </param>
    ''' <returns>
    ''' The SSO Customer update result.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor enable or disable customer account. If DisableFlagValue is True, Account is disabled, if it is False, account is enabled.")> _
    Public Overridable Function SSOEnableDisableCustomerAccount(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal UserName As String, ByVal DisableFlagValue As Boolean) As SSOCustomerUpdateResult
        AuthenticateAuthorize("/SSOEnableDisableCustomerAccount", vendorUsername, vendorPassword)

        Dim result As New SSOCustomerUpdateResult


        Dim vendor As New Business.Vendor

        vendor.Load(vendorUsername)

        If Business.Customer.UpdateDisableAccountFlag(UserName, DisableFlagValue, vendor.Name) Then
            result.Result = True
        Else
            result.Result = False
        End If


        Return result
    End Function

    ''' <summary>
    ''' Allows a Vendor to validate SSO Customer Password. Return Error message if password is not strong.
    ''' </summary>
    ''' <param name="Password">
    ''' The Password.
    ''' </param>
    ''' <param name="vendorPassword">
    ''' The vendor password.
    ''' </param>
    ''' <param name="vendorUsername">
    ''' The vendor username.
    ''' </param>
    ''' <returns>
    ''' The error message for invalid password.
    ''' </returns>
    <WebMethod(Description:="Allows a Vendor to validate SSO Customer Password. Return Error message if password is not strong.")> _
    Public Overridable Function SSOCustomerPasswordIsStrong(ByVal vendorUsername As String, ByVal vendorPassword As String, ByVal Password As String) As String
        AuthenticateAuthorize("/SSOCustomerPasswordIsStrong", vendorUsername, vendorPassword)

        Dim ErrorMessage As String = String.Empty


        If (Not Business.Customer.PasswordIsStrong(Password)) Then
            ErrorMessage = ExceptionMessages.InvalidNewPassword
        End If

        Return ErrorMessage
    End Function

#End Region

End Class
End Namespace
