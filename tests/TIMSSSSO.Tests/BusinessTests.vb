Imports TIMSSSSO.Business
Imports Xunit

''' <summary>The business rules the jobs rest on, against the SSO database.</summary>
Public Class BusinessTests

    ''' <summary>
    ''' Loads the customer, opens a session for it and hands back the session identifier, so tests
    ''' can tie tokens to it.
    ''' </summary>
    Private Shared Function SignedIn(userName As String, ByRef sessionIdentifier As String) As Customer
        Dim c As New Customer()
        c.Load(userName)
        sessionIdentifier = c.CreateNewSession(False)
        Return c
    End Function

    ''' <summary>
    ''' A customer token works only for the vendor it was made for.
    ''' </summary>
    <Fact>
    Public Sub CustomerTokenIsGoodOnceAndRefreshesForTheSameSessionAndVendor()
        Dim v As Vendor = NewVendor()
        Dim other As Vendor = NewVendor()
        Dim session As String = Nothing
        Dim token As String = SignedIn(NewCustomer(), session).GenerateCustomerToken(v.Identifier)

        Assert.Null(Customer.IsTokenValid(other.UserName, token))
        ' A good check uses up the token and answers a new one for the same session. A second use
        ' of the old token is refused, and the new one keeps working.
        Dim fresh As String = Customer.IsTokenValid(v.UserName, token)
        Assert.False(String.IsNullOrEmpty(fresh))
        Assert.Null(Customer.IsTokenValid(v.UserName, token))
        Assert.Equal(session, CStr(Db.Scalar("select sessionidentifier from customertoken where token = @t", "t", fresh)))
        Assert.NotNull(Customer.IsTokenValid(v.UserName, fresh))
    End Sub

    ''' <summary>
    ''' The first session is pushed one minute past expiry so that every check sees it as ended.
    ''' </summary>
    <Fact>
    Public Sub SessionEndsAtExpiryAndAtLogout()
        Dim v As Vendor = NewVendor()
        Dim expiring As String = Nothing
        Dim token As String = SignedIn(NewCustomer(), expiring).GenerateCustomerToken(v.Identifier)
        Assert.True(Customer.IsSessionValid(expiring))
        Db.Execute("update ssosession set expiredate = now() - interval '1 minute' where sessionidentifier = @s", "s", expiring)
        Assert.False(Customer.IsSessionValid(expiring))
        Assert.Null(Customer.IsTokenValid(v.UserName, token))
        ' At least this session is ended by the monitor, which stamps its end date. Other expired
        ' sessions may be counted too, hence >=.
        Assert.True(SessionMonitor.EndExpiredSessions() >= 1)
        Assert.NotNull(Db.Scalar("select enddate from ssosession where sessionidentifier = @s", "s", expiring))

        Dim loggedOut As String = Nothing
        Dim second As String = SignedIn(NewCustomer(), loggedOut).GenerateCustomerToken(v.Identifier)
        ' Logging out by token ends its session, so the token stops working.
        Customer.LogoutByToken(second)
        Assert.False(Customer.IsSessionValid(loggedOut))
        Assert.Null(Customer.IsTokenValid(v.UserName, second))
    End Sub

    <Fact>
    Public Sub VendorTokenOfAnotherVendorOrGarbageIsRefused()
        Dim v As Vendor = NewVendor()
        ' The token is encrypted with this vendor's keys, so another vendor must reject it, and
        ' text that is no token must be rejected as well.
        Dim encrypted As String = v.Encrypt(New Token(VendorUrl))
        Assert.False(NewVendor().IsValidToken(encrypted))
        Assert.False(v.IsValidToken("not a token"))
    End Sub

    ''' <summary>
    ''' The cases show a password needs both letters and digits and enough length. "secret123"
    ''' passes, but the 6-character "short1", letters only and digits only fail.
    ''' </summary>
    <Theory>
    <InlineData("secret123", True)>
    <InlineData("short1", False)>
    <InlineData("lettersonly", False)>
    <InlineData("123456789", False)>
    Public Sub PasswordRule(password As String, strong As Boolean)
        Assert.Equal(strong, Customer.PasswordIsStrong(password))
    End Sub

    ''' <summary>
    ''' Only the cases shown pin the rule: a dotted mail-like name passes, while a very short name
    ''' or one with a space fails.
    ''' </summary>
    <Theory>
    <InlineData("jane.doe@mail.example", True)>
    <InlineData("abc", False)>
    <InlineData("has space", False)>
    Public Sub UserNameRule(userName As String, strong As Boolean)
        Assert.Equal(strong, Customer.UserNameIsStrong(userName))
    End Sub

    ''' <summary>
    ''' An address needs an @ and a dotted domain: "jane@mail" fails for lacking the dot.
    ''' </summary>
    <Theory>
    <InlineData("jane@mail.example", True)>
    <InlineData("jane@mail", False)>
    <InlineData("jane mail.example", False)>
    Public Sub EmailRule(email As String, valid As Boolean)
        Assert.Equal(valid, Customer.IsValidEmail(email))
    End Sub

    <Fact>
    Public Sub RegisterStoresASaltedHashAndRefusesATakenName()
        Dim userName As String = NewCustomer()
        ' The same name in upper case counts as taken, so name checks ignore case.
        Assert.False(Customer.RegisterNewUser(userName.ToUpper(), Password, "x@mail.example", "", "", "TEST"))
        Dim hashes As DataTable = Db.Query("select passwordhash, passwordsalt from customer where username = @u", "u", userName)
        ' The stored hash differs from the password, yet the password still authenticates.
        Assert.NotEqual(Password, CStr(hashes.Rows(0)(0)))
        Assert.True(Customer.Authenticate(userName, Password))
        Assert.False(Customer.Authenticate(userName, "wrong1234"))
    End Sub

    <Fact>
    Public Sub UpdatesCheckTheirRules()
        Dim userName As String = NewCustomer()
        Dim errorText As String = Nothing
        ' Renaming to another customer's name is refused, as is a malformed e-mail or a weak
        ' password.
        Assert.False(Customer.UpdateUserName(userName, NewCustomer(), "TEST", errorText))
        Assert.False(Customer.UpdateEmail(userName, "bad", "TEST", errorText))
        Assert.False(Customer.UpdatePassword(userName, "weak", "TEST"))
        Assert.True(Customer.UpdatePassword(userName, "better456", "TEST"))
        Assert.True(Customer.Authenticate(userName, "better456"))
        ' A disabled account fails Authenticate even with the right password.
        ' SSOCustomerAuthenticate answers the reason instead of a customer.
        Assert.True(Customer.UpdateDisableAccountFlag(userName, True, "TEST"))
        Assert.False(Customer.Authenticate(userName, "better456"))
        Assert.Equal("This account is disabled.", Customer.SSOCustomerAuthenticate(userName, "better456", "TEST")(0).ErrorMessage)
    End Sub

    <Fact>
    Public Sub GrantDecidesWebServiceAccess()
        Dim v As Vendor = NewVendor("SSOCustomerGet")
        ' A full service URL is judged by its last segment, the method name, against the vendor's
        ' grants.
        Assert.True(Vendor.AuthorizeAccess(v.UserName, "http://host/SSO/webservice/service.asmx/SSOCustomerGet"))
        Assert.False(Vendor.AuthorizeAccess(v.UserName, "http://host/SSO/webservice/service.asmx/SSOCustomerLogout"))
        Assert.True(Vendor.AuthenticateAndAuthorizeAccess(v.UserName, v.Password, "SSOCustomerGet"))
        ' A lower-cased password is refused.
        Assert.False(Vendor.AuthenticateAndAuthorizeAccess(v.UserName, v.Password.ToLower(), "SSOCustomerGet"))
        ' Setting grantaccess to 0 keeps the grant row but withdraws the access.
        Db.Execute("update vendorwebservicesecurity set grantaccess = 0 where vendorid = @id", "id", v.Id)
        Assert.False(Vendor.AuthorizeAccess(v.UserName, "SSOCustomerGet"))
    End Sub

End Class
