Imports System.Net
Imports System.Xml.Linq
Imports TIMSSSSO.Business
Imports Xunit

''' <summary>The vendor web service over SOAP 1.1 (and HTTP POST) on the running site.</summary>
Public Class WebServiceTests

    ''' <summary>
    ''' The vendor's user name and password are always the first name and value pairs. Soap reads
    ''' its arguments as alternating element name and element value.
    ''' </summary>
    Private Shared Function Credentials(v As Vendor) As Object()
        Return {"vendorUsername", v.UserName, "vendorPassword", v.Password}
    End Function

    Private Shared Function CallAs(v As Vendor, method As String, ParamArray arguments As Object()) As XElement
        ' Credentials are placed before the method's own arguments. For example, CallAs(v, "X",
        ' "a", "1") sends the child elements vendorUsername, vendorPassword and a, in that order.
        Return Soap(method, Credentials(v).Concat(arguments).ToArray())
    End Function

    ''' <summary>Registers through the service and answers the new customer token.</summary>
    Private Shared Function Register(v As Vendor, userName As String) As String
        ' Registers through the service. Result must be "true" before the token is returned, so a
        ' refused registration fails here rather than later in the caller.
        Dim result As XElement = CallAs(v, "SSOCustomerRegister", "userName", userName, "newPassword", Password,
                                        "emailAddress", userName & "@mail.example", "firstName", "F", "lastName", "L")
        Assert.Equal("true", result.Field("Result"))
        Return result.Field("NewCustomerToken")
    End Function

    ''' <summary>An HTTP POST call to the web service; answers the method's result element.</summary>
    Private Shared Function PostAs(v As Vendor, method As String, ParamArray pairs As String()) As XElement
        ' The same call sent as an HTTP form POST instead of SOAP: credentials first, then pairs
        ' taken two at a time, so a trailing unpaired name is dropped.
        Dim form As New Specialized.NameValueCollection From {{"vendorUsername", v.UserName}, {"vendorPassword", v.Password}}
        For index As Integer = 0 To pairs.Length - 2 Step 2
            form.Add(pairs(index), pairs(index + 1))
        Next
        ' The reply is decoded as UTF-8 and parsed, and its root is returned as the result
        ' element; Field then reads that element's children.
        Return XElement.Parse(Text.Encoding.UTF8.GetString(New WebClient().UploadValues(Browser.Root & "webservice/service.asmx/" & method, form)))
    End Function

    <Fact>
    Public Sub TokenCheckIsSingleUseAndAnswersANewToken()
        Dim v As Vendor = NewVendor()
        Dim token As String = Register(v, Unique("ws"))
        Dim first As XElement = CallAs(v, "SSOCustomerTokenIsValid", "customerToken", token)
        Assert.Equal("true", first.Field("Valid"))
        ' Checking the same token again answers "false". The NewCustomerToken from the first check
        ' is valid, so each successful check hands out a replacement token.
        Assert.Equal("false", CallAs(v, "SSOCustomerTokenIsValid", "customerToken", token).Field("Valid"))
        Assert.Equal("true", CallAs(v, "SSOCustomerTokenIsValid", "customerToken", first.Field("NewCustomerToken")).Field("Valid"))
    End Sub

    <Fact>
    Public Sub CustomerIdentifiersAreSetAndRead()
        Dim v As Vendor = NewVendor()
        Dim userName As String = Unique("ws")
        Dim token As String = Register(v, userName)
        Dim timssId As String = Unique("T")
        ' Set answers the identifier it stored, and Get finds it again through the customer token,
        ' not the user name.
        Assert.Equal(timssId, CallAs(v, "TIMSSCustomerIdentifierSet", "userName", userName, "TIMSSCustomerIdentifier", timssId).Field("CustomerIdentifier"))
        Assert.Equal(timssId, CallAs(v, "TIMSSCustomerIdentifierGet", "customerToken", token).Field("CustomerIdentifier"))
        ' The vendor's own identifier, set by token, is read back by token.
        CallAs(v, "VendorSSOCustomerIdentifierSet", "customerToken", token, "VendorsSSOCustomerIdentifier", "V-77")
        Assert.Equal("V-77", CallAs(v, "VendorSSOCustomerIdentifierGet", "customerToken", token).Field("CustomerIdentifier"))
        ' For a user name with no customer, the answer carries an Errors element instead of an
        ' identifier.
        Assert.NotNull(CallAs(v, "TIMSSCustomerIdentifierSet", "userName", "nobody-" & userName, "TIMSSCustomerIdentifier", "X").Field("Errors"))
    End Sub

    <Fact>
    Public Sub LogoutEndsEveryTokenOfTheCustomer()
        Dim v As Vendor = NewVendor()
        Dim userName As String = Unique("ws")
        Dim registered As String = Register(v, userName)
        ' The customer has three tokens: the one from registration, its replacement from the
        ' check, and one from a member-site sign-in. Logging out with the sign-in token makes the
        ' replacement token invalid too.
        Dim fresh As String = CallAs(v, "SSOCustomerTokenIsValid", "customerToken", registered).Field("NewCustomerToken")
        Dim signedIn As String = CustomerTokenFrom(v, MemberSiteTests.SignIn(v, userName).Location)
        CallAs(v, "SSOCustomerLogout", "customerToken", signedIn)
        Assert.Equal("false", CallAs(v, "SSOCustomerTokenIsValid", "customerToken", fresh).Field("Valid"))
    End Sub

    <Fact>
    Public Sub VendorTokenEncryptOverHttpPostSignsInAndCustomerTokenDecryptReadsTheCt()
        Dim v As Vendor = NewVendor()
        ' VendorTokenEncrypt, called over HTTP POST with the vendor block and return URL, answers
        ' a vt that the login page accepts.
        Dim answer As XElement = PostAs(v, "VendorTokenEncrypt", "vendorBlock", v.Block, "url", VendorUrl)
        Dim member As Browser = MemberSiteTests.SignIn(v, NewCustomer(), query:="vi=" & v.Identifier & "&vt=" & Uri.EscapeDataString(answer.Field("VendorToken")))
        ' The ct is taken as the word characters after ct= in the redirect.
        Dim ct As String = Text.RegularExpressions.Regex.Match(member.Location, "ct=(\w+)").Groups(1).Value

        ' CustomerTokenDecrypt turns that ct into a customer token that validates. The value "zz"
        ' instead answers Errors.
        Dim token As String = CallAs(v, "CustomerTokenDecrypt", "vendorBlock", v.Block, "customerToken", ct).Field("CustomerToken")
        Assert.Equal("true", CallAs(v, "SSOCustomerTokenIsValid", "customerToken", token).Field("Valid"))
        Assert.NotNull(CallAs(v, "CustomerTokenDecrypt", "vendorBlock", v.Block, "customerToken", "zz").Field("Errors"))
    End Sub

    <Fact>
    Public Sub AccessNeedsTheRightPasswordAndTheGrant()
        ' This vendor is granted only AuthorizeAccess and SSOCustomerGet. AuthorizeAccess answers
        ' "true" only for the granted method with the right password.
        Dim v As Vendor = NewVendor("AuthorizeAccess", "SSOCustomerGet")
        Assert.Equal("true", CallAs(v, "AuthorizeAccess", "theVendorUsername", v.UserName, "theVendorPassword", v.Password, "webServiceUri", "SSOCustomerGet").Field("Result"))
        Assert.Equal("false", CallAs(v, "AuthorizeAccess", "theVendorUsername", v.UserName, "theVendorPassword", v.Password, "webServiceUri", "SSOCustomerLogout").Field("Result"))
        Assert.Equal("false", CallAs(v, "AuthorizeAccess", "theVendorUsername", v.UserName, "theVendorPassword", "wrong", "webServiceUri", "SSOCustomerGet").Field("Result"))
        ' None of these three methods is granted to this vendor, and each one answers the text in
        ' Errors rather than raising a SOAP fault.
        For Each method As String In {"CustomerAuthenticateAndGetId", "CustomerAuthenticateAndGetCustomerInfo", "CustomerAuthenticateAndGetVendorCustomerId"}
            Assert.Equal("Vendor Authentication Failed", CallAs(v, method, "customerUserName", "x", "customerPassword", "y").Field("Errors"))
        Next
        ' A call to an ungranted method such as SSOCustomerLogout raises a SOAP fault that says
        ' "Access denied".
        Dim refused As SoapFault = Assert.Throws(Of SoapFault)(Sub() CallAs(v, "SSOCustomerLogout", "customerToken", "x"))
        Assert.Contains("Access denied", refused.Message)
        ' A wrong vendor password also raises a fault, even for a granted method.
        Assert.Throws(Of SoapFault)(Sub() Soap("SSOCustomerGet", "vendorUsername", v.UserName, "vendorPassword", "wrong", "TIMSSCustomerId", "x"))
        ' SSOSendPasswordReset is not granted here, yet it answers "false" as a plain value, read
        ' from the Result element's text.
        Assert.Equal("false", Soap("SSOSendPasswordReset", "vendorUsername", v.UserName, "vendorPassword", v.Password, "emailAddress", "a@b.example", "vendorIdentifier", "", "vendorToken", "").Value)
    End Sub

    <Fact>
    Public Sub CustomerGetByEachKey()
        Dim v As Vendor = NewVendor()
        Dim timssId As String = Unique("T")
        Dim userName As String = NewCustomer(timssId)
        ' The same customer is found by TIMSS id, by e-mail and by user name, each answering its
        ' own fields.
        Assert.Equal(userName, CallAs(v, "SSOCustomerGet", "TIMSSCustomerId", timssId).Field("UserName"))
        Assert.Equal("true", CallAs(v, "SSOCustomerGetByEmail", "EmailAddress", userName & "@mail.example").Field("UserExists"))
        Assert.Equal("false", CallAs(v, "SSOCustomerGetByEmail", "EmailAddress", "none-" & userName & "@mail.example").Field("UserExists"))
        Assert.Equal(userName & "@mail.example", CallAs(v, "SSOCustomerGetByUsername", "UserName", userName).Field("Email"))
        Dim token As String = Register(v, Unique("ws"))
        Assert.Equal("true", CallAs(v, "SSOCustomerGetByCustomerToken", "customerToken", token).Field("UserExists"))
        ' The vendor with id 1, called over HTTP POST, also finds a customer whose token came from
        ' another vendor's registration.
        Assert.Equal("true", PostAs(Admin, "SSOCustomerGetByCustomerToken", "customerToken", token).Field("UserExists"))
        ' A token that does not exist answers UserExists "false", not an error.
        Assert.Equal("false", CallAs(v, "SSOCustomerGetByCustomerToken", "customerToken", "unknown").Field("UserExists"))
    End Sub

    <Fact>
    Public Sub DuplicateEmailIsReportedAndRefusedForUpdates()
        Dim v As Vendor = NewVendor()
        Dim email As String = Unique("shared") & "@mail.example"
        ' Two customers are given the same address directly through the business layer.
        Customer.RegisterNewUser(Unique("dup"), Password, email, "", "", "TEST")
        Customer.RegisterNewUser(Unique("dup"), Password, email, "", "", "TEST")
        ' The lookup by that shared address answers that a user exists but gives no UserName, and
        ' password and user-name updates by that address answer "false".
        Dim found As XElement = CallAs(v, "SSOCustomerGetByEmail", "EmailAddress", email)
        Assert.Equal("true", found.Field("UserExists"))
        Assert.Null(found.Field("UserName"))
        Assert.Equal("false", CallAs(v, "SSOCustomerUpdatePassword", "CustomerEmailAddress", email, "newPassword", "other789").Field("Result"))
        Assert.Equal("false", CallAs(v, "SSOCustomerUpdateUserName", "CustomerEmailAddress", email, "newUserName", Unique("nn")).Field("Result"))
    End Sub

    <Theory>
    <InlineData("bad-email", "{0}", "secret123", "Email Address invalid.")>
    <InlineData("ok@mail.example", "a b", "secret123", "user name must be")>
    <InlineData("ok@mail.example", "{0}", "weak", "password must be")>
    <InlineData("ok@mail.example", "TAKEN", "secret123", "Customer username exists.")>
    Public Sub RegisterRefusals(email As String, userName As String, pwd As String, message As String)
        Dim v As Vendor = NewVendor()
        ' "TAKEN" becomes an existing customer's name; otherwise "{0}" is filled with a unique
        ' value, while "a b" stays as written.
        Dim name As String = If(userName = "TAKEN", NewCustomer(), String.Format(userName, Unique("r")))
        Dim result As XElement = CallAs(v, "SSOCustomerRegister", "userName", name, "newPassword", pwd,
                                        "emailAddress", email, "firstName", "", "lastName", "")
        Assert.Equal("false", result.Field("Result"))
        Assert.Contains(message, result.Field("Errors"))
        ' After a refusal, the name exists only in the TAKEN case.
        Assert.Equal(userName = "TAKEN", Customer.UserNameExists(name))
    End Sub

    <Fact>
    Public Sub RegisterLoginWithoutTokenAndWithRandomPasswordMailsAReset()
        Dim v As Vendor = NewVendor()
        ' Name and address come from separate Unique calls, so they differ. When no token is
        ' needed, registration succeeds and no NewCustomerToken is answered.
        Dim plain As XElement = PostAs(Admin, "SSOCustomerRegisterLogin", "userName", Unique("rl"), "newPassword", Password,
                                       "emailAddress", Unique("rl") & "@mail.example", "firstName", "", "lastName", "", "SSOCustomerTokenNeeded", "false")
        Assert.Equal("true", plain.Field("Result"))
        Assert.Null(plain.Field("NewCustomerToken"))
        Dim userName As String = Unique("rp")
        ' Registering with a random password succeeds with no Errors and mails a reset link to the
        ' given address.
        Dim random As XElement = CallAs(v, "SSOCustomerRegisterWithRandomPassword", "userName", userName, "newPassword", "Rnd" & Unique("9"),
                                        "emailAddress", userName & "@mail.example", "firstName", "", "lastName", "", "SSOCustomerTokenNeeded", "true")
        Assert.Equal("true", random.Field("Result"))
        Assert.Null(random.Field("Errors"))
        Assert.Contains("FPR.aspx?e=", MailTo(userName & "@mail.example"))
    End Sub

    <Fact>
    Public Sub UpdatesByEmailTimssIdAndUserName()
        Dim v As Vendor = NewVendor()
        Dim timssId As String = Unique("T")
        Dim userName As String = NewCustomer(timssId)
        Dim email As String = userName & "@mail.example"
        ' The password is changed by e-mail, then by TIMSS id, then by user name. The final
        ' Authenticate shows that the last change took effect.
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdatePassword", "CustomerEmailAddress", email, "newPassword", "byemail1").Field("Result"))
        Assert.True(Customer.Authenticate(userName, "byemail1"))
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdatePasswordByTimssID", "TimssCustomerId", timssId, "newPassword", "bytimss2").Field("Result"))
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdatePasswordByUserName", "UserName", userName, "newPassword", "byuser33").Field("Result"))
        Assert.True(Customer.Authenticate(userName, "byuser33"))
        ' A one-character password is refused with the strength rule's message.
        Assert.Contains("password must be", CallAs(v, "SSOCustomerUpdatePasswordByUserName", "UserName", userName, "newPassword", "x").Field("Errors"))

        Dim newEmail As String = Unique("new") & "@mail.example"
        ' The address moves to newEmail, back to the original by TIMSS id, then to newEmail again
        ' by user name. So newEmail is the current address used for the renames below.
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdateEmail", "oldEmailAddress", email, "newEmailAddress", newEmail).Field("Result"))
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdateEmailByTimssID", "oldEmailAddress", newEmail, "newEmailAddress", email, "TimssCustomerId", timssId).Field("Result"))
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdateEmailByUserName", "newEmailAddress", newEmail, "UserName", userName).Field("Result"))
        ' An invalid new address and an unknown old address each answer their own error text.
        Assert.Equal("Email Address invalid.", CallAs(v, "SSOCustomerUpdateEmail", "oldEmailAddress", newEmail, "newEmailAddress", "bad").Field("Errors"))
        Assert.Equal("Customer E-mail doesnt exist.", CallAs(v, "SSOCustomerUpdateEmail", "oldEmailAddress", "no-" & newEmail, "newEmailAddress", email).Field("Errors"))

        Dim renamed As String = Unique("renamed")
        ' The rename by e-mail uses newEmail. The rename by TIMS id restores the original name,
        ' and renaming to another existing customer's name answers "false".
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdateUserName", "CustomerEmailAddress", newEmail, "newUserName", renamed).Field("Result"))
        Assert.Equal("true", CallAs(v, "SSOCustomerUpdateUserNameByTimssID", "newUserName", userName, "TimssCustomerId", timssId).Field("Result"))
        Assert.Equal("false", CallAs(v, "SSOCustomerUpdateUserNameByTimssID", "newUserName", NewCustomer(), "TimssCustomerId", timssId).Field("Result"))
    End Sub

    <Fact>
    Public Sub AuthenticateFamily()
        Dim v As Vendor = NewVendor()
        Dim timssId As String = Unique("T")
        Dim userName As String = NewCustomer(timssId)
        Assert.Equal("true", CallAs(v, "SSOCustomerAuthenticate", "userName", userName, "password", Password).Field("Result"))
        Assert.Equal("false", CallAs(v, "SSOCustomerAuthenticate", "userName", userName, "password", "wrong999").Field("Result"))
        ' CustomerId is the TIMSS id given when the customer was created.
        Assert.Equal(timssId, CallAs(v, "CustomerAuthenticateAndGetId", "customerUserName", userName, "customerPassword", Password).Field("CustomerId"))
        Assert.Equal("false", CallAs(v, "CustomerAuthenticateAndGetId", "customerUserName", userName, "customerPassword", "wrong999").Field("Result"))

        Dim info As XElement = CallAs(v, "CustomerAuthenticateAndGetCustomerInfo", "customerUserName", userName, "customerPassword", Password, "calledFrom", "TEST_APP")
        Assert.Equal(timssId, info.Field("CustomerId"))
        ' Exactly one successful customerlogin row is recorded for this user with calledFrom
        ' TEST_APP.
        Assert.Equal(1L, CLng(Db.Scalar("select count(*) from customerlogin where username = @u and calledfrom = 'TEST_APP' and successful", "u", userName)))

        Dim model As Vendor = ModelAssociation()
        ' For the vendor loaded as MODELASSOCIATION, CustomerId is the vendor identifier set
        ' through that vendor ("MA-1"). That customer was registered with no TIMSS id.
        CallAs(model, "VendorSSOCustomerIdentifierSet", "customerToken", Register(model, userName & "m"), "VendorsSSOCustomerIdentifier", "MA-1")
        Assert.Equal("MA-1", CallAs(model, "CustomerAuthenticateAndGetCustomerInfo", "customerUserName", userName & "m", "customerPassword", Password, "calledFrom", "X").Field("CustomerId"))
    End Sub

    ''' <summary>The model association vendor, known by its user name.</summary>
    Private Shared Function ModelAssociation() As Vendor
        ' The vendor with id 900 is inserted only when none has its user name, so reruns reuse it.
        ' Every web service is granted, and "on conflict do nothing" skips rows that already
        ' exist.
        Db.Execute("insert into vendor (id, name, identifier, username, password, block) select 900, 'Model', 900, 'MODELASSOCIATION', 'AB12', 'CD34' " &
                   "where not exists (select 1 from vendor where username = 'MODELASSOCIATION')")
        Db.Execute("insert into vendorwebservicesecurity (vendorid, webserviceid, grantaccess) select 900, id, 1 from webservice on conflict do nothing")
        Dim v As New Vendor()
        v.Load("MODELASSOCIATION")
        Return v
    End Function

    <Fact>
    Public Sub DeleteDuplicateAndAnonymizedCustomers()
        Dim v As Vendor = NewVendor()
        Dim first As String = Unique("T"), second As String = Unique("T"), third As String = Unique("T")
        ' Each customer gets its own TIMSS id. The XML lists the first two ids, and both customers
        ' are removed by one call.
        Dim a As String = NewCustomer(first), b As String = NewCustomer(second), c As String = NewCustomer(third)
        Dim xml As String = "<DuplicateCustomers><CustomerId>" & first & "</CustomerId><CustomerId>" & second & "</CustomerId></DuplicateCustomers>"
        Assert.Equal("true", CallAs(v, "SSODeleteDuplicateCustomer", "DuplicateCustomerXML", xml).Field("Result"))
        Assert.False(Customer.UserNameExists(a) OrElse Customer.UserNameExists(b))
        ' Malformed XML answers "false".
        Assert.Equal("false", CallAs(v, "SSODeleteDuplicateCustomer", "DuplicateCustomerXML", "<oops").Field("Result"))
        ' The anonymized delete by master id and subCustomerId "0" removes the third customer.
        ' Repeating it answers "false" once that customer is gone.
        Assert.Equal("true", CallAs(v, "SSODeleteAnonymizedCustomer", "masterCustomerID", third, "subCustomerId", "0").Field("Result"))
        Assert.False(Customer.UserNameExists(c))
        Assert.Equal("false", CallAs(v, "SSODeleteAnonymizedCustomer", "masterCustomerID", third, "subCustomerId", "0").Field("Result"))
    End Sub

    <Fact>
    Public Sub DoesVendorCustomerExist()
        Dim v As Vendor = NewVendor()
        Dim userName As String = Unique("dv")
        ' The identifier DV-9 is set through vendor v. A different new vendor sees no vendor
        ' customer for the same user, and an unknown user name answers Errors.
        CallAs(v, "VendorSSOCustomerIdentifierSet", "customerToken", Register(v, userName), "VendorsSSOCustomerIdentifier", "DV-9")
        Dim found As XElement = CallAs(v, "SSOCustomerDoesVendorCustomerExist", "username", userName)
        Assert.Equal("true", found.Field("VendorCustomerAlreadyExist"))
        Assert.Equal("DV-9", found.Field("VendorCustomerId"))
        Assert.Equal("false", CallAs(NewVendor(), "SSOCustomerDoesVendorCustomerExist", "username", userName).Field("VendorCustomerAlreadyExist"))
        Assert.NotNull(CallAs(v, "SSOCustomerDoesVendorCustomerExist", "username", "none-" & userName).Field("Errors"))
    End Sub

    <Fact>
    Public Sub SendPasswordResetByEmailAndByUserName()
        Dim v As Vendor = NewVendor()
        Dim userName As String = NewCustomer()
        Dim email As String = userName & "@mail.example"
        ' A reset sent with the vendor identifier mails a link carrying &vi=.
        Assert.Equal("true", Soap("SSOSendPasswordReset", Credentials(v).Concat({"emailAddress", email, "vendorIdentifier", v.Identifier.ToString(), "vendorToken", "vt"}).ToArray()).Value)
        Assert.Contains("&vi=" & v.Identifier, MailTo(email))
        ' The reset by user name succeeds only when the address matches that customer.
        Assert.Equal("true", Soap("SSOSendPasswordResetByUserName", Credentials(v).Concat({"UserName", userName, "emailAddress", email, "vendorIdentifier", "", "vendorToken", ""}).ToArray()).Value)
        Assert.Equal("false", Soap("SSOSendPasswordResetByUserName", Credentials(v).Concat({"UserName", userName, "emailAddress", "other@mail.example", "vendorIdentifier", "", "vendorToken", ""}).ToArray()).Value)
    End Sub

    <Fact>
    Public Sub DisabledAccountCannotSignIn()
        Dim v As Vendor = NewVendor()
        Dim userName As String = NewCustomer()
        ' Disabling through the service makes authentication answer "false" and shows
        ' DisableAccountFlag "true". Enabling again restores sign-in.
        Assert.Equal("true", CallAs(v, "SSOEnableDisableCustomerAccount", "UserName", userName, "DisableFlagValue", "true").Field("Result"))
        Assert.Equal("false", CallAs(v, "SSOCustomerAuthenticate", "userName", userName, "password", Password).Field("Result"))
        Assert.Equal("true", CallAs(v, "SSOCustomerGetByUsername", "UserName", userName).Field("DisableAccountFlag"))
        CallAs(v, "SSOEnableDisableCustomerAccount", "UserName", userName, "DisableFlagValue", "false")
        Assert.Equal("true", CallAs(v, "SSOCustomerAuthenticate", "userName", userName, "password", Password).Field("Result"))
    End Sub

    <Fact>
    Public Sub PasswordIsStrongAnswersTheRule()
        Dim v As Vendor = NewVendor()
        ' A password that passes the rule answers an empty string; a failing one answers the
        ' rule's text, including the 8-character minimum.
        Assert.Equal("", CallAs(v, "SSOCustomerPasswordIsStrong", "Password", "secret123").Value)
        Assert.Contains("at least 8 characters", CallAs(v, "SSOCustomerPasswordIsStrong", "Password", "weak").Value)
    End Sub

End Class
