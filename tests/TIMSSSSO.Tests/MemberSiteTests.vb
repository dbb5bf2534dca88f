Imports System.Net
Imports TIMSSSSO.Business
Imports Xunit

''' <summary>The member site's jobs, through the running site as a browser uses it.</summary>
Public Class MemberSiteTests

    ''' <summary>
    ''' Builds form fields from alternating name and value arguments, two at a time. The loop stops
    ''' at Length - 2, so a trailing name with no value is dropped: Form("a", "1", "b") gives {a:
    ''' "1"}. A name given twice keeps its last value, so callers can override a field.
    ''' </summary>
    Friend Shared Function Form(ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For index As Integer = 0 To pairs.Length - 2 Step 2
            fields(pairs(index)) = pairs(index + 1)
        Next
        Return fields
    End Function

    ''' <summary>Opens the login page from the vendor and signs in; answers the browser.</summary>
    Friend Shared Function SignIn(v As Vendor, userName As String, Optional password As String = Fixture.Password, Optional rememberMe As Boolean = False, Optional query As String = Nothing) As Browser
        ' A new Browser starts with an empty cookie jar, so each sign-in begins signed out. The
        ' GET must come before Post, because Post takes its hidden fields and form action from the
        ' last page's Html.
        Dim browser As New Browser()
        ' When query is given, it replaces the vendor query entirely; otherwise VendorQuery(v)
        ' supplies vi and an encrypted vt for VendorUrl.
        browser.Get("Login.aspx?" & If(query, VendorQuery(v)))
        Dim fields As Dictionary(Of String, String) = Form("LoginTextBox", userName, "PasswordTextBox", password, "SubmitButton", "Sign in")
        ' The checkbox field is added only when it is wanted; an unchecked box is left out of the
        ' posted form, as a browser would leave it.
        If rememberMe Then fields("RememberMeCheckBox") = "on"
        ' Post sends the form to the login page's form action. Redirects are not followed, so the
        ' returned browser holds the 302 status and its absolute Location.
        browser.Post(fields)
        Return browser
    End Function

    ''' <summary>
    ''' A success is a 302 whose Location starts with VendorUrl followed directly by ?ct=.
    ''' CustomerTokenFrom answers Nothing when it finds no hex ct, so NotNull also proves the ct
    ''' decrypts with this vendor's key.
    ''' </summary>
    Private Shared Sub AssertSentBackWithToken(browser As Browser, v As Vendor)
        Assert.Equal(HttpStatusCode.Found, browser.Status)
        Assert.StartsWith(VendorUrl & "?ct=", browser.Location)
        Assert.NotNull(CustomerTokenFrom(v, browser.Location))
    End Sub

#Region "Sign in, return, remember me, footer"

    <Fact>
    Public Sub SignInSendsTheMemberBackWithASingleUseToken()
        Dim v As Vendor = NewVendor()
        Dim userName As String = NewCustomer()
        ' The first check uses its own browser and only reads the login page's footer. The wrong
        ' password answers the login page again, so the message is read from Html rather than from
        ' a redirect.
        Assert.Contains("Version: 1.0", New Browser().Get("Login.aspx?" & VendorQuery(v)))
        Assert.Contains("Invalid user name or password.", SignIn(v, userName, "wrong9999").Html)

        Dim browser As Browser = SignIn(v, userName)
        AssertSentBackWithToken(browser, v)
        Dim token As String = CustomerTokenFrom(v, browser.Location)
        ' The first IsTokenValid call answers a value and the second answers Nothing, so checking
        ' a token uses it up.
        Assert.NotNull(Customer.IsTokenValid(v.UserName, token))
        Assert.Null(Customer.IsTokenValid(v.UserName, token))
    End Sub

    <Fact>
    Public Sub PostedVendorValuesAnswerAnAutoPostingForm()
        Dim v As Vendor = NewVendor()
        Dim browser As New Browser()
        ' Send with a body posts vi and vt as form fields instead of query values.
        ' EscapeDataString keeps the encrypted vt intact inside the urlencoded body.
        browser.Send("Login.aspx", "vi=" & v.Identifier & "&vt=" & Uri.EscapeDataString(v.Encrypt(New Token(VendorUrl))))
        browser.Post(Form("LoginTextBox", NewCustomer(), "PasswordTextBox", Fixture.Password, "SubmitButton", "Sign in"))
        Assert.Contains("action=""" & VendorUrl & """ method=""post""", browser.Html)
        ' With posted vendor values, the site answers an HTML form that posts to VendorUrl, with
        ' ct as an uppercase hex hidden field. The test reads ct from that field, compares it with
        ' the ct response header, then decrypts it into a valid customer token.
        Dim ct As String = Text.RegularExpressions.Regex.Match(browser.Html, "name=""ct"" value=""([0-9A-F]+)""").Groups(1).Value
        Assert.Equal(ct, browser.Headers("ct"))
        Assert.NotNull(Customer.IsTokenValid(v.UserName, v.Decrypt(ct).Value))
    End Sub

    <Fact>
    Public Sub BadVendorTokenGoesToTheAssociation()
        ' The query gives an identifier and a vt that do not form a valid vendor token for that
        ' vendor. After SignIn's post, Location must be the default association's DefaultUrl.
        Dim browser As Browser = SignIn(NewVendor(), NewCustomer(), query:="vi=1&vt=0123")
        Assert.Equal(Association.GetDefault().DefaultUrl, browser.Location)
    End Sub

    <Fact>
    Public Sub SignedInMemberReturnsStraightToTheVendor()
        Dim v As Vendor = NewVendor()
        Dim browser As Browser = SignIn(v, NewCustomer())
        ' The first redirect is kept so the test can show that the later return carries a
        ' different ct.
        Dim first As String = browser.Location
        ' The same browser still holds the session cookie, so DefaultLogin sends the member
        ' straight back with a token, without the login form.
        browser.Get("DefaultLogin.aspx?" & VendorQuery(v))
        AssertSentBackWithToken(browser, v)
        Assert.NotEqual(first, browser.Location)
        ' DPLF=Y on Login.aspx also returns a signed-in member with a token.
        browser.Get("Login.aspx?DPLF=Y&" & VendorQuery(v))
        AssertSentBackWithToken(browser, v)

        Dim stranger As New Browser()
        ' With no cookies and DPLF=Y, the site sends the stranger to VendorUrl exactly, with no ct
        ' at all.
        stranger.Get("Login.aspx?DPLF=Y&" & VendorQuery(v))
        Assert.Equal(VendorUrl, stranger.Location)
    End Sub

    <Fact>
    Public Sub RememberMeCookieSignsInANewBrowserUntilSignOut()
        Dim v As Vendor = NewVendor()
        Dim browser As Browser = SignIn(v, NewCustomer(), rememberMe:=True)
        ' The SSO cookie is read from the jar for the site root. Its expiry must fall between 89
        ' and 91 days from now, which allows for run time around a 90-day lifetime.
        Dim cookie As Cookie = browser.Cookies.GetCookies(New Uri(Browser.Root))("SSO")
        Assert.InRange(cookie.Expires, Date.Now.AddDays(89), Date.Now.AddDays(91))

        Dim other As New Browser()
        other.Cookies.Add(New Cookie("SSO", cookie.Value, "/", "127.0.0.1"))
        other.Get("Login.aspx?" & VendorQuery(v))
        AssertSentBackWithToken(other, v)

        ' The DefaultLogin page is loaded first with GoToRegister=N, because Post sends btnLogout
        ' to that page's form action along with its hidden fields.
        browser.Get("DefaultLogin.aspx?GoToRegister=N&" & VendorQuery(v))
        browser.Post(Form("btnLogout", "Sign out"))
        ' After sign-out, the session behind the cookie value is no longer valid. The same value
        ' in a new browser now gets the login page (200) instead of a redirect.
        Assert.False(Customer.IsSessionValid(cookie.Value))
        Dim later As New Browser()
        later.Cookies.Add(New Cookie("SSO", cookie.Value, "/", "127.0.0.1"))
        later.Get("Login.aspx?" & VendorQuery(v))
        Assert.Equal(HttpStatusCode.OK, later.Status)
    End Sub

    <Fact>
    Public Sub DisabledAccountCannotSignIn()
        Dim userName As String = NewCustomer()
        ' The flag is set directly through the business layer, with "TEST" as the last argument,
        ' before any sign-in is tried.
        Customer.UpdateDisableAccountFlag(userName, True, "TEST")
        Assert.Contains("This account is disabled.", SignIn(NewVendor(), userName).Html)
    End Sub

#End Region

#Region "Register and activate"

    Private Shared Function RegisterForm(userName As String, email As String, password As String, confirm As String) As Dictionary(Of String, String)
        ' The field names carry the RegisterUserControl1$ prefix, which ASP.NET gives controls
        ' inside a user control. A different prefix would not reach the register form's controls.
        Return Form("RegisterUserControl1$EmailTextBox", email, "RegisterUserControl1$UsernameTextBox", userName,
                    "RegisterUserControl1$PasswordTextBox", password, "RegisterUserControl1$ConfirmPasswordTextBox", confirm,
                    "RegisterUserControl1$SubmitButton", "Register")
    End Function

    ''' <summary>
    ''' In each case the placeholder "new" becomes a fresh unique name and "taken" becomes an
    ''' existing customer's name; any other name is posted as written. "{0}" in the e-mail is filled
    ''' with its own unique value, and the message is looked for in the answered page.
    ''' </summary>
    <Theory>
    <InlineData("new", "{0}@mail.example", "secret123", "other1234", "do not match")>
    <InlineData("new", "not-an-address", "secret123", "secret123", "e-mail address is not valid")>
    <InlineData("a b", "{0}@mail.example", "secret123", "secret123", "user name must be")>
    <InlineData("new", "{0}@mail.example", "weak", "weak", "password must be")>
    <InlineData("taken", "{0}@mail.example", "secret123", "secret123", "already in use")>
    Public Sub RegisterRefusesWithTheMessage(userName As String, email As String, password As String, confirm As String, message As String)
        Dim v As Vendor = NewVendor()
        Dim taken As Boolean = userName = "taken"
        ' For example, "a b" is posted unchanged and must be refused by the user-name rule, while
        ' "taken" resolves to a name that already exists.
        userName = If(taken, NewCustomer(), If(userName = "new", Unique("reg"), userName))
        Dim browser As New Browser()
        browser.Get("Register.aspx?" & VendorQuery(v))
        browser.Post(RegisterForm(userName, String.Format(email, Unique("reg")), password, confirm))
        Assert.Contains(message, browser.Html)
        ' After a refusal, the name exists only in the taken case, which shows that no refused
        ' form created an account.
        Assert.Equal(taken, Customer.UserNameExists(userName))
    End Sub

    <Fact>
    Public Sub RegisterCreatesSignsInAndReturnsToTheVendor()
        Dim v As Vendor = NewVendor()
        Dim userName As String = Unique("reg")
        Dim browser As New Browser()
        browser.Get("Register.aspx?" & VendorQuery(v))
        browser.Post(RegisterForm(userName, userName & "@mail.example", "secret123", "secret123"))
        AssertSentBackWithToken(browser, v)
        ' Registering signs the member in and sends them back with a token, and the account
        ' authenticates with the posted password.
        Assert.True(Customer.Authenticate(userName, "secret123"))
    End Sub

    Private Shared Function Activate(browser As Browser, memberId As String, lastName As String, postalCode As String) As String
        ' Posts member id, last name and postal code through the
        ' ActivePersonifyAccountUserControl1 fields and answers the resulting page's HTML.
        Return browser.Post(Form("ActivePersonifyAccountUserControl1$txt_MemberId", memberId, "ActivePersonifyAccountUserControl1$txt_LastName", lastName,
                                 "ActivePersonifyAccountUserControl1$txt_PostalCode", postalCode, "ActivePersonifyAccountUserControl1$SubmitButton", "Continue"))
    End Function

    <Fact>
    Public Sub ActivateLinksAMemberToANewLoginOnce()
        Dim v As Vendor = NewVendor()
        ' Deletes any customer already linked to vendor customer id M1003, so activation always
        ' starts unlinked and the test can be run again.
        Db.Execute("delete from customer where id in (select customerid from vendorcustomer where vendorcustomerid = 'M1003')")
        Dim browser As New Browser()
        ' CID=stale is sent in the query; the redirect checked below must not carry it on.
        browser.Get("ActiveAccount.aspx?" & VendorQuery(v) & "&CID=stale")
        ' A last name that does not match the record answers the page with lblError.
        Assert.Contains("lblError", Activate(browser, "M1003", "Smith", "60601"))

        Activate(browser, "M1003", "brown", "60601")
        ' A matching activation redirects to Register.aspx with the same vendor query and a new
        ' CID.
        Assert.Contains("Register.aspx?" & VendorQuery(v) & "&CID=", browser.Location)
        Assert.DoesNotContain("stale", browser.Location)
        Dim cancel As New Browser()
        ' A separate browser opens the register link with the parameter written as lowercase cid.
        ' Cancel there still goes back to Login.aspx with the same vendor query.
        cancel.Get(browser.Location.Replace("&CID=", "&cid="))
        cancel.Post(Form("RegisterUserControl1$CancelButton", "Cancel"))
        Assert.Equal(Browser.Root & "Login.aspx?" & VendorQuery(v), cancel.Location)

        Dim userName As String = Unique("carol")
        ' The first browser reloads the Register URL, so its following Post uses that page's
        ' hidden fields.
        browser.Get(browser.Location)
        browser.Post(RegisterForm(userName, userName & "@mail.example", "secret123", "secret123"))
        AssertSentBackWithToken(browser, v)
        ' After registering, GetPersonifyCustomerIfExist("M1003") answers the new user name, which
        ' shows the member is linked to the new login.
        Assert.Equal(userName, Customer.GetPersonifyCustomerIfExist("M1003"))

        Dim again As New Browser()
        again.Get("ActiveAccount.aspx?" & VendorQuery(v))
        ' Activating the same member a second time in a new browser answers lblAlreadyExist, and
        ' Cancel on that page returns to Login.aspx.
        Assert.Contains("lblAlreadyExist", Activate(again, "M1003", "Brown", "60601"))
        again.Post(Form("ActivePersonifyAccountUserControl1$CancelButton", "Cancel"))
        Assert.Equal(Browser.Root & "Login.aspx?" & VendorQuery(v), again.Location)
    End Sub

#End Region

#Region "Forgot password, reset link, forgot user name, change e-mail"

    Private Shared Function ResetLink(mail As String) As String
        ' Saved mail is quoted-printable: removing "=" followed by CRLF rejoins a wrapped link,
        ' and "=3D" is turned back into "=". The pattern then takes the http URL to FPR.aspx with
        ' its query, up to the first whitespace.
        Dim link As String = Text.RegularExpressions.Regex.Match(mail.Replace("=" & vbCrLf, ""), "http://\S+FPR\.aspx\?\S+").Value
        Return link.Replace("=3D", "=")
    End Function

    <Fact>
    Public Sub LookupByMemberIdMailsAResetLink()
        Dim timssId As String = Unique("T")
        ' The customer gets a unique TIMSS id, and the lookup below is done by that id.
        Dim userName As String = NewCustomer(timssId)
        Dim browser As New Browser()
        browser.Get("ForgotPasswordLookup.aspx")
        ' A member id that matches no customer answers the not-found message.
        Assert.Contains("The Member ID you have entered is not found", browser.Post(Form("LookUpEmailUserControl1$MemberIdTextBox", "none-" & timssId, "LookUpEmailUserControl1$LookUpButton", "Look up")))
        browser.Post(Form("LookUpEmailUserControl1$MemberIdTextBox", timssId, "LookUpEmailUserControl1$LookUpButton", "Look up"))
        ' A found member id answers the customer's e-mail in a readonly field. The Send post then
        ' carries that page's hidden fields.
        Assert.Contains("readonly", browser.Html)
        Assert.Contains(userName & "@mail.example", browser.Html)
        browser.Post(Form("ForgotPasswordUserControl1$SendButton", "Send Reset Password"))
        ' MailTo polls the mail folder for up to about five seconds, so a reset mail sent a little
        ' late is still found.
        Assert.Contains("FPR.aspx?e=", MailTo(userName & "@mail.example"))
    End Sub

    <Fact>
    Public Sub ResetLinkSetsThePasswordOnce()
        Dim v As Vendor = NewVendor()
        Dim userName As String = NewCustomer()
        Dim browser As New Browser()
        browser.Get("ForgotPassword.aspx?" & VendorQuery(v))
        ' An address with no customer answers "was not found".
        Assert.Contains("was not found", browser.Post(Form("ForgotPasswordUserControl1$EmailTextBox", "none-" & userName & "@mail.example", "ForgotPasswordUserControl1$SendButton", "Send")))
        browser.Post(Form("ForgotPasswordUserControl1$EmailTextBox", userName & "@mail.example", "ForgotPasswordUserControl1$SendButton", "Send"))
        Dim link As String = ResetLink(MailTo(userName & "@mail.example"))
        ' The link carries the vendor identifier because the forgot-password page was opened with
        ' the vendor query.
        Assert.Contains("&vi=" & v.Identifier, link)

        Dim page As New Browser()
        page.Get(link)
        ' Each call posts to the page the link opened and replaces page.Html, so the next call
        ' uses the hidden fields of the previous answer.
        Dim reset = Function(password As String, confirm As String) page.Post(Form("PasswordResetUserControl1$NewPasswordTextBox", password,
                                                                                "PasswordResetUserControl1$ConfirmPasswordTextBox", confirm, "PasswordResetUserControl1$SubmitButton", "Save"))
        Assert.Contains("do not match", reset("newpass123", "other1234"))
        Assert.Contains("password must be", reset("weak", "weak"))
        reset("newpass123", "newpass123")
        ' A reset that passes both checks redirects to the completion page with e=.
        Assert.StartsWith(Browser.Root & "ForgotPasswordResetComplete.aspx?e=", page.Location)
        ' Follow loads the completion page; its login link carries vi and vt, with & written as
        ' &amp; in the HTML.
        Assert.Contains("login.aspx?vi=" & v.Identifier & "&amp;vt=", page.Follow())
        ' Without vendor values, the completion page's login link has empty vi and vt.
        Assert.Contains("login.aspx?vi=&amp;vt=", New Browser().Get("ForgotPasswordResetComplete.aspx?e=a%40mail.example&p=1"))
        Assert.False(Customer.Authenticate(userName, Fixture.Password))
        Assert.True(Customer.Authenticate(userName, "newpass123"))

        Dim again As New Browser()
        ' The same link, opened again in a fresh browser after a successful reset, is refused as
        ' no longer valid.
        again.Get(link)
        Assert.Contains("no longer valid", again.Post(Form("PasswordResetUserControl1$NewPasswordTextBox", "third1234",
                                                           "PasswordResetUserControl1$ConfirmPasswordTextBox", "third1234", "PasswordResetUserControl1$SubmitButton", "Save")))
    End Sub

    <Fact>
    Public Sub ForgotUsernameCarriesTheViewportTag()
        ' The viewport meta tag must come right after the opening head tag.
        Assert.Contains("<head><meta name=""viewport"" content=""initial-scale=1"">", New Browser().Get("ForgotUsername.aspx"))
    End Sub

    <Fact>
    Public Sub ChangeEmailAfterSignIn()
        Dim v As Vendor = NewVendor()
        Dim userName As String = NewCustomer()
        ' Setting the flag directly in the database makes sign-in redirect to CER.aspx instead of
        ' back to the vendor.
        Db.Execute("update customer set changeemailrequired = true where username = @u", "u", userName)
        Dim browser As Browser = SignIn(v, userName)
        Assert.StartsWith(Browser.Root & "CER.aspx?", browser.Location)
        ' Follow loads CER.aspx, which shows the current address.
        Assert.Contains("Current Email Address: " & userName & "@mail.example", browser.Follow())

        ' Each call posts to the current page and replaces browser.Html, so the refusals below run
        ' one after another on the same page.
        Dim change = Function(email As String, confirm As String) browser.Post(Form("CustomerEmailResetUserControl1$NewEmailTextBox", email,
                                                                                   "CustomerEmailResetUserControl1$ConfirmEmailTextBox", confirm, "CustomerEmailResetUserControl1$SubmitButton", "Save"))
        Assert.Contains("do not match", change("a@mail.example", "b@mail.example"))
        Assert.Contains("is not valid", change("bad", "bad"))
        ' Another customer's address is refused as already in use.
        Dim taken As String = NewCustomer() & "@mail.example"
        Assert.Contains("already in use", change(taken, taken))
        Dim fresh As String = Unique("changed") & "@mail.example"
        change(fresh, fresh)
        ' A successful change redirects to Login.aspx. Loading the customer again shows the new
        ' address and ChangeEmailRequired cleared.
        Assert.StartsWith(Browser.Root & "Login.aspx?", browser.Location)
        Dim c As New Customer()
        c.Load(userName)
        Assert.Equal(fresh, c.Email)
        Assert.False(c.ChangeEmailRequired)
    End Sub

#End Region

    <Fact>
    Public Sub ApplicationErrorIsLogged()
        ' GENERAL messages are counted before and after the request for a missing page. Only an
        ' increase is required, not an exact difference.
        Dim before As Long = CLng(Db.Scalar("select count(*) from logmessage where code = 'GENERAL'"))
        Dim browser As New Browser()
        browser.Get("NoSuchPage.aspx")
        Assert.Equal(HttpStatusCode.NotFound, browser.Status)
        Assert.True(CLng(Db.Scalar("select count(*) from logmessage where code = 'GENERAL'")) > before)
    End Sub

End Class
