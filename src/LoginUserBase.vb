Imports Generic.Foundation.WebControls
Imports System.Web.Configuration
Imports System.Web
Imports System.Configuration


''' <summary>
''' This class can be inherited by any web page to give it the 
''' LoginUser functionality.
''' </summary>
''' <remarks></remarks>
Public Class LoginUserBase
    Inherits PageBase

    Public Const COOKIE_NAME As String = "SSO"

    ''' <summary>
    ''' Convenience property for setting and getting the ViewState
    ''' bit which tells us that the VendorIdentifier and VendorToken
    ''' came to us on the Url.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Property ReceivedPostDataFromUrl() As Boolean
        Get
            If Me.ViewState("rp") Is Nothing Then
                Return False
            Else
                Return Convert.ToBoolean(Me.ViewState("rp"))
            End If
        End Get
        Set(ByVal value As Boolean)
            Me.ViewState("rp") = value
        End Set
    End Property

    ''' <summary>
    ''' Convenience property for setting and getting the ViewState
    ''' entry for VendorIdentifier.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Property VendorIdentifier() As String
        Get
            If Me.ViewState("vi") Is Nothing Then
                'set it in viewstate
                Dim newValue As String

                'Look first for forms collection where it will be if posted
                newValue = Request.Form("vi")
                If newValue <> "" Then
                    'store in viewstate that we received it through post
                    ReceivedPostDataFromUrl = True
                End If

                'Now look for querystring value which it will be when VBA 
                'is not on a Vendor's site.
                If newValue Is Nothing OrElse newValue = "" Then
                    newValue = Request.QueryString("vi")
                End If

                Return newValue
            Else
                Return Convert.ToString(Me.ViewState("vi"))
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("vi") = value
        End Set
    End Property

    ''' <summary>
    ''' Convenience property for setting and getting the ViewState
    ''' entry for VendorToken.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Property VendorToken() As String
        Get
            If Me.ViewState("vt") Is Nothing Then
                'set it in viewstate
                Dim newValue As String

                'Look first for forms collection where it will be if posted
                newValue = Request.Form("vt")

                'Now look for querystring value which it will be when VBA 
                'is not on a Vendor's site.
                If newValue Is Nothing OrElse newValue = "" Then
                    newValue = Request.QueryString("vt")
                End If

                Return newValue
            Else
                Return Convert.ToString(Me.ViewState("vt"))
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("vt") = value
        End Set
    End Property

    ''' <summary>
    ''' Updates SSO managed account to be associated with appropriate security group and logs the customer in
    ''' </summary>
    ''' <param name="userName">Login Name</param>
    ''' <param name="password">Login Password</param>
    ''' <param name="rememberMe">Remember Me checkbox was on of off</param>
    ''' <returns>True if login was successful, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Overridable Function LoginUser(ByVal userName As String, ByVal password As String, ByVal rememberMe As Boolean) As Boolean
        ' Authenticate the user.
        If Not Business.Customer.Authenticate(userName, password) Then
            Return False
        End If

        Dim sso As New Business.Customer()

        sso.Load(userName)

        Return LoginCustomer(sso, rememberMe, False)
    End Function

    Public Overridable Function LoginUser(ByVal emailAddress As String, ByVal rememberMe As Boolean) As Boolean
        Dim ssoCustomer As New Business.Customer

        ssoCustomer.LoadByEmailAddress(emailAddress)


        Return LoginCustomer(ssoCustomer, rememberMe, False)
    End Function

    Public Overridable Function LoadbyUserNameAndLogin(ByVal emailAddress As String, ByVal userName As String, ByVal rememberMe As Boolean) As Boolean
        Dim ssoCustomer As New Business.Customer
        ssoCustomer.Load(userName)
        If Not ssoCustomer.Email.ToLower.Equals(emailAddress.ToLower) Then
            Return False
        End If
        Return LoginCustomer(ssoCustomer, rememberMe, False)
    End Function


    Public Overridable Function LoginUser(ByVal userName As String, ByVal password As String, ByVal rememberMe As Boolean, ByVal ChangeEmail As Boolean) As Boolean
        If Not Business.Customer.Authenticate(userName, password) Then
            Return False
        End If
        Dim sso As New Business.Customer()
        sso.Load(userName)
        Return LoginCustomer(sso, rememberMe, ChangeEmail)
    End Function


    Public Overridable Function LoginUser(ByVal userName As String, ByVal password As String, ByVal rememberMe As Boolean, ByVal ChangeEmail As Boolean, calledFrom As String) As Business.Customer.clsAuthenticateAndGetIdResult
        Dim result as List(of Business.Customer.clsAuthenticateAndGetIdResult) = Business.Customer.SSOCustomerAuthenticate(userName, password, calledFrom)

        If result.Count > 0 
            If Not result(0).LoginSuccessful Then
                Return result(0)
            End If
        
            Dim sso As New Business.Customer()
            sso.Load(userName)
            CompleteLoginCustomer(sso, rememberMe, ChangeEmail)
            Return result(0)
        End If

        return Nothing
    End Function

    Private Function RememberMeIsEnabled() As Boolean
        'options can only be True or False.  Set default in Web.config to False.
        If Business.ServiceLocator.ConfigurationHandler.Read("EnableRememberMeFunctionality") Is Nothing OrElse Business.ServiceLocator.ConfigurationHandler.Read("EnableRememberMeFunctionality") <> "True" Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function SSOCookieDomainName() As String
        'adding a global setting for the domain for the SSO server when 
        'VBA is behind a load balancer and a ip address or specific server is exposed
        Dim cookieDomain As String = String.Empty

            cookieDomain = Business.ServiceLocator.ConfigurationHandler.Read("SSOCookieDomainName")
            If (String.IsNullOrWhiteSpace(cookieDomain)) Then
                cookieDomain = String.Empty
            End If

        Return cookieDomain
    End Function 

    Private Sub CompleteLoginCustomer(ssoCustomer As Business.Customer, rememberMe As Boolean, ChangeEmail As Boolean)
        'Add to the session.
        LoginCustomer(ssoCustomer, rememberMe, ChangeEmail)
    End Sub

    ''' <summary>
    ''' Set the session cookie for the assoc.
    ''' Also for logged in users a cookie is set to remember who is logged in.
    ''' </summary>
    ''' <param name="ssoCustomer"></param>
    ''' <param name="rememberMe"></param>
    ''' <param name="ChangeEmail"></param>
    ''' <returns>True if they logged in correctly</returns>
    ''' <remarks></remarks>
    Private Function LoginCustomer(ssoCustomer As Business.Customer, rememberMe As Boolean, ChangeEmail As Boolean) As Boolean
        'Add Cookie SSO
        Dim customerToken As String

        Dim sessionID As String = ssoCustomer.CreateNewSession(rememberMe)

        Session.Add(COOKIE_NAME, sessionID)

        If RememberMeIsEnabled() Then
            If rememberMe Then
                'save setting
                Dim cookieDomain As String = SSOCookieDomainName()

                Response.Cookies(COOKIE_NAME).Value = sessionID

                If (Not String.IsNullOrEmpty(cookieDomain)) Then
                    Response.Cookies(COOKIE_NAME).Domain = cookieDomain
                End If


                Response.Cookies(COOKIE_NAME).Expires = Business.ServiceLocator.DateTime.Now.AddDays(90)  'for 90 days

            End If
        End If

        If Not Request("ResetEmail") Is Nothing AndAlso Request("ResetEmail") = "Y" Or ssoCustomer.ChangeEmailRequired Or ChangeEmail = True Then
            Response.Redirect(Request.ApplicationPath & "/CER.aspx?" & Request.QueryString.ToString(), True)
        End If

        'We now have a newly logged in customer.  Check to make sure the VendorIdentifier and 
        'VendorToken values are valid and then send the customer to the 
        'assoc site with a valid token.
        CheckVendorToken()
        customerToken = ssoCustomer.GenerateCustomerToken(Convert.ToInt32(VendorIdentifier))
        SendToVendor(customerToken)

        Return True
    End Function

    ''' <summary>
    ''' Determines if a customer is logged in.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function IsCustomerLoggedIn() As Boolean
        Dim sessionID As String = GetSessionIdentifierFromSessionOrCookie()
        If Not String.IsNullOrEmpty(sessionID) Then
            If Business.Customer.IsSessionValid(sessionID) Then
                ' Session was valid, the customer is already logged in
                Return True
            End If
        End If
        Return False
    End Function

    Protected Overridable Function GetCustomerSessionIdentifier() As String
        Return GetSessionIdentifierFromSessionOrCookie()
    End Function

    ''' <summary>
    ''' Send the customer to the assoc site along with a customer token.
    ''' </summary>
    ''' <param name="customerToken"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub SendToVendor(ByVal customerToken As String)
        Dim vendorTokenValue As String = VendorToken
        Dim ssoVendor As New Business.Vendor()
        ssoVendor.Load(Convert.ToInt32(VendorIdentifier))
        Dim tknVendor As Business.Token = ssoVendor.Decrypt(vendorTokenValue)
        Dim vendorUrl As String = Server.UrlDecode(tknVendor.Value)
        Dim encryptedCustomerToken As String = ssoVendor.Encrypt(New Business.Token(customerToken))

        If ReceivedPostDataFromUrl Then
            BasePage.RenderNoCachingHeaders()

            Dim formText As String
            formText = String.Format("<html><body onload=""javascript:document.myForm.submit()"">" + "<form id=""myForm"" name=""myForm"" action=""{0}"" method=""post"">" + "<input type=""hidden"" name=""ct"" value=""{1}"">" + "</form>" + "</body></html>", vendorUrl, encryptedCustomerToken)
            Response.Headers.Add("ct", encryptedCustomerToken)
            Response.Write(formText)
            Response.[End]()
        Else
            Response.Redirect(GenerateUrl(vendorUrl, encryptedCustomerToken), True)
        End If
    End Sub

    Protected Overridable Sub SendToVendorDPLF()
        Dim vendorTokenValue As String = VendorToken
        Dim ssoVendor As New Business.Vendor()
        ssoVendor.Load(Convert.ToInt32(VendorIdentifier))
        Dim tknVendor As Business.Token = ssoVendor.Decrypt(vendorTokenValue)
        Dim vendorUrl As String = Server.UrlDecode(tknVendor.Value)

        If ReceivedPostDataFromUrl Then
            BasePage.RenderNoCachingHeaders()

            Dim formText As String
            formText = String.Format("<html><body onload=""javascript:document.myForm.submit()"">" + "<form id=""myForm"" name=""myForm"" action=""{0}"" method=""post"">" +
                                     "</form>" + "</body></html>", vendorUrl)

            Response.Write(formText)
            Response.[End]()
        Else
            Response.Redirect(vendorUrl, True)
        End If
    End Sub

    Private Function GenerateUrl(ByVal vendorUrl As String, ByVal encryptedCustomerToken As String) As String
        Dim tokenParameter As String

        If vendorUrl.IndexOf("?") <> -1 Then
            tokenParameter = "&ct="
        Else
            If vendorUrl.EndsWith("?") Then
                tokenParameter = "ct="
            Else
                tokenParameter = "?ct="
            End If
        End If

        Return vendorUrl & tokenParameter & encryptedCustomerToken
    End Function

    ''' <summary>
    ''' Checks the session for a session identifier. If no session identifier is found, it checks it in the cookie and if found,
    ''' the value is written to the session. If still no value, the function returns an empty String.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetSessionIdentifierFromSessionOrCookie() As String
        If Session(COOKIE_NAME) Is Nothing Then
            'Check if the session identifier is present in the cookie.
            Dim cookie As System.Web.HttpCookie = Request.Cookies(COOKIE_NAME)
            If Not (cookie Is Nothing) Then
                Session(COOKIE_NAME) = cookie.Value
            End If
        End If

        'if still nothing, cookie is no longer valid.  return an empty string 
        If Session(COOKIE_NAME) Is Nothing Then
            Return String.Empty
        Else
            'return the session value for the cookie only
            return Session(COOKIE_NAME).tostring()
        End If
    End Function

    ''' <summary>
    ''' Meant to be called only after we know there is a VendorIdentifier
    ''' and VendorToken which came from the Vendor as we are about to send the 
    ''' customer back to the Vendor.
    ''' This function determines if the VendorIdentifier is an int and maps to a Vendor
    ''' which can be loaded, and if the VendorToken can be successfully decrypted.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CheckVendorToken()
        Dim ssoVendor As New Business.Vendor()
        Dim strVendorToken As String
        Try
            Dim strVendorIdentifier As String
            strVendorIdentifier = VendorIdentifier
            strVendorToken = VendorToken
            Dim vendorId As Integer = Integer.Parse(strVendorIdentifier)
            ssoVendor.Load(vendorId)
        Catch ex As Exception
            Business.LogHandler.LogMessage("BADVENDORIDENTIFIER", ex)
            SendToAssociation()
        End Try

        If Not ssoVendor.IsValidToken(strVendorToken) Then
            Business.LogHandler.LogMessage("BADVENDORTOKEN", "Not valid token")
            SendToAssociation()
        End If
    End Sub

    Private Sub SendToAssociation()
        Dim sa As Business.Association = Business.Association.GetDefault()
        Response.Redirect(sa.DefaultUrl, True)
    End Sub

    Private Sub SetTokenValues()
        ' Get the vendor identifier
        Dim ssoVendor As New Business.Vendor
        ssoVendor.Load(Convert.ToInt32(VendorIdentifier))

        _AutoLoginUserName = ssoVendor.GetUserIdFromToken(VendorToken)
        _AutoLoginPassword = ssoVendor.GetPasswordFromToken(VendorToken)
        _RememberMe = ssoVendor.GetRememberMeFromToken(VendorToken)

        ' set the page's attributes
        _VendorBlock = ssoVendor.Block
        _VendorPassword = ssoVendor.Password
    End Sub


    Private _AutoLoginUserName As String = String.Empty
    Private _AutoLoginPassword As String = String.Empty
    Private _VendorBlock As String = String.Empty
    Private _VendorPassword As String = String.Empty
    Private _RememberMe As Boolean = False

    Public ReadOnly Property VendorBlock() As String
        Get
            Return _VendorBlock
        End Get
    End Property

    Public ReadOnly Property VendorPassword() As String
        Get
            Return _VendorPassword
        End Get
    End Property

    Protected ReadOnly Property AutoLoginUserName() As String
        Get
            If _AutoLoginUserName = String.Empty Then
                Me.SetTokenValues()
            End If
            Return _AutoLoginUserName
        End Get
    End Property

    Protected ReadOnly Property AutoLoginPassword() As String
        Get
            If _AutoLoginPassword = String.Empty Then
                Me.SetTokenValues()
            End If

            Return _AutoLoginPassword
        End Get
    End Property

    Protected ReadOnly Property RememberMe() As Boolean
        Get
            If (Business.ServiceLocator.ConfigurationHandler.Read("EnableRememberMeFunctionality") Is Nothing OrElse Business.ServiceLocator.ConfigurationHandler.Read("EnableRememberMeFunctionality") = "False") Then
                Return False
            Else
                If _AutoLoginPassword = String.Empty Then
                    Me.SetTokenValues()
                End If

                Return _RememberMe
            End If
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        PersistVendorValues()
    End Sub

    Protected Sub PersistVendorValues()
        ' Write to ViewState.
        Me.VendorIdentifier = Me.VendorIdentifier
        Me.VendorToken = Me.VendorToken
    End Sub

End Class
