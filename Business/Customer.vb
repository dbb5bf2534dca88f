Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' A member who signs in once here: the account, its sessions and the single-use customer tokens
''' handed to vendors. Passwords are stored as salted PBKDF2 hashes.
''' </summary>
Public Class Customer

    ''' <summary>One answer of an authentication: the login result and one of the customer's vendor identifiers.</summary>
    Public Class clsAuthenticateAndGetIdResult
        ''' <summary>
        ''' LoginSuccessful is True on each row VendorResults builds, and False only on the
        ''' single-result failure answers of the site sign-in and AuthenticateAndGetCustomerInfo.
        ''' </summary>
        Public Property LoginSuccessful As Boolean
        Public Property ErrorMessage As String
        ''' <summary>
        ''' IsTimssVendor, VendorCustomerId and VendorUserName are filled only by VendorResults from
        ''' one vendorcustomer row. On the site's own sign-in, on failures and for a customer with
        ''' no vendor links they stay False or Nothing.
        ''' </summary>
        Public Property IsTimssVendor As Boolean
        Public Property VendorCustomerId As String
        Public Property VendorUserName As String
    End Class

    ' One rule each; ExceptionMessages.InvalidNewPassword / InvalidUserNameText say them to the member.
    Private Const PasswordRule As String = "^(?=.*[A-Za-z])(?=.*[0-9]).{8,}$"
    ''' <summary>
    ''' The user name must be 4 to 50 characters from letters, digits, dot, underscore, at sign and
    ''' hyphen. For example "jo" is too short, and "jane.doe@x" passes.
    ''' </summary>
    Private Const UserNameRule As String = "^[A-Za-z0-9._@-]{4,50}$"
    Private Const EmailRule As String = "^[\w.+-]+@[\w-]+(\.[\w-]+)*\.[A-Za-z]{2,}$"

    ''' <summary>
    ''' CheckLogin gives this same text for an unknown user name, a missing password and a wrong
    ''' password, so the answer does not show which of them failed.
    ''' </summary>
    Private Const InvalidLogin As String = "Invalid user name or password."
    ''' <summary>
    ''' This text is only reached after the password has matched, so only a caller who knows the
    ''' password learns that the account is disabled.
    ''' </summary>
    Private Const DisabledLogin As String = "This account is disabled."

    ''' <summary>
    ''' The Load methods set these properties through Fill. When no row is found they keep their
    ''' previous values: 0, Nothing or False on a new object. Callers test UserName Is Nothing to
    ''' see whether a load found a customer.
    ''' </summary>
    Public Property Id As Integer
    Public Property UserName As String
    Public Property Email As String
    Public Property DisableAccountFlag As Boolean
    Public Property ChangeEmailRequired As Boolean

    ''' <summary>
    ''' This field is set by LoadBySessionIdentifier when a customer is found, and by
    ''' CreateNewSession. GenerateCustomerToken ties each new token to it and opens a session first
    ''' when it is still Nothing.
    ''' </summary>
    Private _sessionIdentifier As String

    ''' <summary>
    ''' The text ends with a space so the callers can append a join or where clause. Fill reads
    ''' these columns by name.
    ''' </summary>
    Private Const SelectCustomer As String = "select c.id, c.username, c.email, c.disableaccountflag, c.changeemailrequired from customer c "

#Region "Loading"

    ''' <summary>
    ''' The user name is matched without regard to case. The query has no limit, so Fill takes
    ''' whichever row comes first.
    ''' </summary>
    Public Sub Load(userName As String)
        Fill(Db.Query(SelectCustomer & "where lower(c.username) = lower(@username)", "username", userName))
    End Sub

    ''' <summary>
    ''' Several customers may share an address (GetEmailAddressCount counts them), so the one with
    ''' the lowest id is loaded.
    ''' </summary>
    Public Sub LoadByEmailAddress(emailAddress As String)
        Fill(Db.Query(SelectCustomer & "where lower(c.email) = lower(@email) order by c.id limit 1", "email", emailAddress))
    End Sub

    ''' <summary>
    ''' This only joins the session to its customer. It does not check end date or expiry;
    ''' LoadByCustomerToken checks those before it calls this.
    ''' </summary>
    Public Sub LoadBySessionIdentifier(sessionIdentifier As String)
        Fill(Db.Query(SelectCustomer & "join ssosession s on s.customerid = c.id where s.sessionidentifier = @session",
                      "session", sessionIdentifier))
        ' The session identifier is kept only when a customer was loaded, so a later
        ' GenerateCustomerToken does not attach tokens to an unknown session.
        If UserName IsNot Nothing Then _sessionIdentifier = sessionIdentifier
    End Sub

    ''' <summary>Loads the customer of a customer token whose session still lives.</summary>
    Public Sub LoadByCustomerToken(customerToken As String)
        ' The token's session must still be open (no enddate) and not yet expired at the service
        ' clock's now. Unlike IsTokenValid, this does not look at the used flag or the vendor.
        Dim rows As DataTable = Db.Query("select sessionidentifier from customertoken t join ssosession s using (sessionidentifier) " &
                                         "where t.token = @token and s.enddate is null and s.expiredate > @now",
                                         "token", customerToken, "now", ServiceLocator.DateTime.Now)
        ' An unknown token, or one whose session has ended or expired, leaves the object unloaded.
        If rows.Rows.Count > 0 Then LoadBySessionIdentifier(CStr(rows.Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' The vendor customer id is matched only through vendors flagged istimssvendor. When several
    ''' customers carry it, the one with the lowest id is taken.
    ''' </summary>
    Public Sub LoadByTIMSSCustomerId(TIMSSCustomerId As String)
        Fill(Db.Query(SelectCustomer & "join vendorcustomer vc on vc.customerid = c.id join vendor v on v.id = vc.vendorid " &
                      "where v.istimssvendor and vc.vendorcustomerid = @id order by c.id limit 1", "id", TIMSSCustomerId))
    End Sub

    ''' <summary>Leaves every field empty when no row was found.</summary>
    Private Sub Fill(rows As DataTable)
        ' With no row this returns without touching any property, so the object keeps whatever it
        ' held before.
        If rows.Rows.Count = 0 Then Return
        Dim row As DataRow = rows.Rows(0)
        Id = CInt(row("id"))
        UserName = CStr(row("username"))
        Email = CStr(row("email"))
        DisableAccountFlag = CBool(row("disableaccountflag"))
        ChangeEmailRequired = CBool(row("changeemailrequired"))
    End Sub

    ''' <summary>
    ''' Db.Scalar gives Nothing both for no row and for NULL. The CType to Integer? is needed
    ''' because in If(…, Nothing, CInt(id)) the Nothing would otherwise become Integer 0 instead of
    ''' no value.
    ''' </summary>
    Friend Shared Function CustomerIdFromUserName(userName As String) As Integer?
        Dim id As Object = Db.Scalar("select id from customer where lower(username) = lower(@username)", "username", userName)
        Return If(id Is Nothing, Nothing, CType(CInt(id), Integer?))
    End Function

    ''' <summary>
    ''' This goes through LoadByCustomerToken, so only tokens of live sessions yield an id. A token
    ''' already marked used still yields one.
    ''' </summary>
    Friend Shared Function CustomerIdFromToken(customerToken As String) As Integer?
        Dim customer As New Customer()
        customer.LoadByCustomerToken(customerToken)
        Return If(customer.UserName Is Nothing, Nothing, CType(customer.Id, Integer?))
    End Function

#End Region

#Region "Sessions and tokens"

    ''' <summary>
    ''' Starts a session: it lives SessionTimeoutMinutes (20 when unset), or 90 days with remember me.
    ''' </summary>
    Public Function CreateNewSession(rememberMe As Boolean) As String
        ' A single clock read serves as both createdate and the base of expiredate, so the two are
        ' consistent.
        Dim now As Date = ServiceLocator.DateTime.Now
        Dim minutes As Integer
        ' A missing or non-numeric setting makes TryParse fail, and 20 is used. With the setting
        ' "45" a session expires 45 minutes after now, and rememberMe overrides it with 90 days.
        If Not Integer.TryParse(ServiceLocator.ConfigurationHandler.Read("SessionTimeoutMinutes"), minutes) Then minutes = 20
        Dim expires As Date = If(rememberMe, now.AddDays(90), now.AddMinutes(minutes))
        ' Format "N" gives 32 hexadecimal digits without hyphens.
        _sessionIdentifier = Guid.NewGuid().ToString("N")
        ' The row takes its customer from Id, so the customer must be loaded first. On a new,
        ' unloaded object Id is 0.
        Db.Execute("insert into ssosession (sessionidentifier, customerid, rememberme, createdate, expiredate) values (@session, @customerid, @rememberme, @now, @expires)",
                   "session", _sessionIdentifier, "customerid", Id, "rememberme", rememberMe, "now", now, "expires", expires)
        Return _sessionIdentifier
    End Function

    ''' <summary>A new single-use token for this customer's session at the vendor.</summary>
    Public Function GenerateCustomerToken(vendorIdentifier As Integer) As String
        ' When no session is loaded, an ordinary (not remember-me) session is opened, and every
        ' later token from this object reuses it.
        If _sessionIdentifier Is Nothing Then CreateNewSession(False)
        Return NewToken(_sessionIdentifier, vendorIdentifier)
    End Function

    Private Shared Function NewToken(sessionIdentifier As String, vendorIdentifier As Integer) As String
        ' A new token is written unused. IsTokenValid later marks it used and replaces it with
        ' another one.
        Dim token As String = Guid.NewGuid().ToString("N")
        Db.Execute("insert into customertoken (token, sessionidentifier, vendoridentifier, createdate) values (@token, @session, @vendor, @now)",
                   "token", token, "session", sessionIdentifier, "vendor", vendorIdentifier, "now", ServiceLocator.DateTime.Now)
        Return token
    End Function

    Public Shared Function IsSessionValid(sessionIdentifier As String) As Boolean
        ' count(*) comes back as a 64-bit value, hence CLng. The session counts only while it
        ' exists, has no enddate and expires after now.
        Return CLng(Db.Scalar("select count(*) from ssosession where sessionidentifier = @session and enddate is null and expiredate > @now",
                              "session", sessionIdentifier, "now", ServiceLocator.DateTime.Now)) > 0
    End Function

    ''' <summary>
    ''' Uses up a customer token issued for this vendor while its session lives, and answers a new
    ''' token for the same session and vendor; Nothing when the token is not good.
    ''' </summary>
    Public Shared Function IsTokenValid(vendorUserName As String, customerToken As String) As String
        ' A single UPDATE … RETURNING both checks and marks the token. It requires the token to be
        ' unused, its session open and unexpired, and the token's vendoridentifier to be the
        ' identifier of the vendor whose user name matches without case. Checking and marking are
        ' not split into a select and a later update.
        Dim used As DataTable = Db.Query("update customertoken t set used = true from ssosession s, vendor v " &
                                         "where t.token = @token and not t.used and s.sessionidentifier = t.sessionidentifier " &
                                         "and s.enddate is null and s.expiredate > @now " &
                                         "and v.identifier = t.vendoridentifier and lower(v.username) = lower(@vendor) " &
                                         "returning t.sessionidentifier, t.vendoridentifier",
                                         "token", customerToken, "now", ServiceLocator.DateTime.Now, "vendor", vendorUserName)
        ' If any condition fails no row is updated, so the token stays as it was and the caller
        ' gets Nothing.
        If used.Rows.Count = 0 Then Return Nothing
        ' The consumed token is replaced by a fresh one for the same session and vendor, so each
        ' validation hands the vendor the token to present next time.
        Return NewToken(CStr(used.Rows(0)(0)), CInt(used.Rows(0)(1)))
    End Function

    Public Shared Sub LogoutBySessionId(sessionIdentifier As String)
        ' Only a session without an end date is touched, so a repeated logout keeps the first end
        ' date.
        Db.Execute("update ssosession set enddate = @now where sessionidentifier = @session and enddate is null",
                   "now", ServiceLocator.DateTime.Now, "session", sessionIdentifier)
    End Sub

    Public Shared Sub LogoutByToken(customerToken As String)
        ' This ends every open session of the token's customer, not only the token's own session.
        ' For an unknown token the subquery is NULL, and customerid = NULL matches no row.
        Db.Execute("update ssosession set enddate = @now where enddate is null and customerid = " &
                   "(select s.customerid from customertoken t join ssosession s on s.sessionidentifier = t.sessionidentifier where t.token = @token)",
                   "now", ServiceLocator.DateTime.Now, "token", customerToken)
    End Sub

    Public Shared ReadOnly Property LoginRememberMeDefault As Boolean
        Get
            ' Only the exact text "True" turns this on. "true", any other value or a missing
            ' setting gives False.
            Return ServiceLocator.ConfigurationHandler.Read("LoginRememberMeDefault") = "True"
        End Get
    End Property

#End Region

#Region "Rules"

    ''' <summary>
    ''' This hands out the same pattern that IsValidEmail uses, so a check made elsewhere with it
    ''' agrees with this class.
    ''' </summary>
    Public Shared Function ReturnEmailRegEx() As String
        Return EmailRule
    End Function

    ''' <summary>
    ''' Nothing is rejected before Regex.IsMatch, which does not accept a null input.
    ''' </summary>
    Public Shared Function IsValidEmail(emailAddress As String) As Boolean
        Return emailAddress IsNot Nothing AndAlso Regex.IsMatch(emailAddress, EmailRule)
    End Function

    ''' <summary>
    ''' At least 8 characters, with at least one letter and one digit. "password" fails for lack of
    ''' a digit, and "passw0rd" passes.
    ''' </summary>
    Public Shared Function PasswordIsStrong(password As String) As Boolean
        Return password IsNot Nothing AndAlso Regex.IsMatch(password, PasswordRule)
    End Function

    ''' <summary>
    ''' Nothing is rejected before the pattern is applied. The rule itself is UserNameRule.
    ''' </summary>
    Public Shared Function UserNameIsStrong(userName As String) As Boolean
        Return userName IsNot Nothing AndAlso Regex.IsMatch(userName, UserNameRule)
    End Function

    Public Shared Function UserNameExists(userName As String) As Boolean
        ' The existence check is case-insensitive through CustomerIdFromUserName, so "Jane" exists
        ' when "jane" is stored.
        Return userName IsNot Nothing AndAlso CustomerIdFromUserName(userName).HasValue
    End Function

    Public Shared Function GetEmailAddressCount(emailAddress As String) As Integer
        ' The count ignores case. SendPasswordReset uses it and goes on only when it is exactly 1.
        Return CInt(Db.Scalar("select count(*) from customer where lower(email) = lower(@email)", "email", emailAddress))
    End Function

    Public Shared Function EmailAddressExists(emailAddress As String) As Boolean
        Return GetEmailAddressCount(emailAddress) > 0
    End Function

#End Region

#Region "Authentication"

    Private Shared Function HashPassword(password As String, salt As String) As String
        ' The salt is stored as Base64 and decoded back to bytes here. PBKDF2 runs 10000
        ' iterations with this constructor's default HMAC-SHA1, and its 32 bytes come out as 44
        ' Base64 characters, the form stored in passwordhash.
        Using pbkdf2 As New Rfc2898DeriveBytes(password, Convert.FromBase64String(salt), 10000)
            Return Convert.ToBase64String(pbkdf2.GetBytes(32))
        End Using
    End Function

    Private Shared Function NewSalt() As String
        ' A VB array bound of 15 gives 16 bytes, which become 24 Base64 characters.
        Dim salt(15) As Byte
        Using random As RandomNumberGenerator = RandomNumberGenerator.Create()
            random.GetBytes(salt)
        End Using
        Return Convert.ToBase64String(salt)
    End Function

    ''' <summary>The customer id when the password is right and the account enabled; else the reason.</summary>
    Private Shared Function CheckLogin(userName As String, password As String, ByRef errorMessage As String) As Integer?
        Dim rows As DataTable = Db.Query("select id, passwordhash, passwordsalt, disableaccountflag from customer where lower(username) = lower(@username)",
                                         "username", userName)
        ' The message is set before any check, so every early return carries InvalidLogin unless a
        ' later step changes it.
        errorMessage = InvalidLogin
        ' A missing password is refused here, before it could reach Rfc2898DeriveBytes.
        If rows.Rows.Count = 0 OrElse password Is Nothing Then Return Nothing
        Dim row As DataRow = rows.Rows(0)
        ' The candidate is hashed with the customer's own stored salt and compared as Base64 text
        ' with the stored hash.
        If HashPassword(password, CStr(row("passwordsalt"))) <> CStr(row("passwordhash")) Then Return Nothing
        ' The disabled flag is checked only after the password matched.
        If CBool(row("disableaccountflag")) Then
            errorMessage = DisabledLogin
            Return Nothing
        End If
        ' On success the message is cleared, and callers copy it into ErrorMessage as Nothing.
        errorMessage = Nothing
        Return CInt(row("id"))
    End Function

    Public Shared Function Authenticate(userName As String, password As String) As Boolean
        ' Passing Nothing to the ByRef parameter hands over a temporary, so the reason is thrown
        ' away and only success counts.
        Return CheckLogin(userName, password, Nothing).HasValue
    End Function

    Private Shared Sub RecordLogin(customerId As Integer?, userName As String, vendorUserName As String, calledFrom As String)
        ' A failed attempt stores customerid as NULL (Db maps Nothing to DBNull) and successful as
        ' False. The attempted user name is kept either way.
        Db.Execute("insert into customerlogin (customerid, username, vendorusername, calledfrom, logindate, successful) values (@customerid, @username, @vendor, @calledfrom, @now, @successful)",
                   "customerid", customerId, "username", userName, "vendor", vendorUserName, "calledfrom", calledFrom,
                   "now", ServiceLocator.DateTime.Now, "successful", customerId.HasValue)
    End Sub

    ''' <summary>The site's own sign-in: one result, and the attempt is recorded.</summary>
    Public Shared Function SSOCustomerAuthenticate(userName As String, password As String, calledFrom As String) As List(Of clsAuthenticateAndGetIdResult)
        Dim errorMessage As String = Nothing
        Dim customerId As Integer? = CheckLogin(userName, password, errorMessage)
        ' Every attempt is recorded, success or not, before the result is built.
        RecordLogin(customerId, userName, Nothing, calledFrom)
        Return New List(Of clsAuthenticateAndGetIdResult) From {
            New clsAuthenticateAndGetIdResult With {.LoginSuccessful = customerId.HasValue, .ErrorMessage = errorMessage}}
    End Function

    ''' <summary>One successful result per vendor identifier of the customer (one without any when it has none).</summary>
    Private Shared Function VendorResults(customerId As Integer) As List(Of clsAuthenticateAndGetIdResult)
        Dim results As New List(Of clsAuthenticateAndGetIdResult)
        For Each row As DataRow In Db.Query("select v.istimssvendor, vc.vendorcustomerid, v.username from vendorcustomer vc join vendor v on v.id = vc.vendorid " &
                                            "where vc.customerid = @customerid order by v.istimssvendor desc, v.id", "customerid", customerId).Rows
            results.Add(New clsAuthenticateAndGetIdResult With {.LoginSuccessful = True, .IsTimssVendor = CBool(row(0)),
                                                                     .VendorCustomerId = CStr(row(1)), .VendorUserName = CStr(row(2))})
        Next
        ' A customer with no vendor links still gets one successful result without vendor fields,
        ' so its list is never empty. AuthenticateAndGetId keeps the empty list to mean failure.
        If results.Count = 0 Then results.Add(New clsAuthenticateAndGetIdResult With {.LoginSuccessful = True})
        Return results
    End Function

    ''' <summary>An empty list when the vendor or the customer credentials are wrong.</summary>
    Public Shared Function AuthenticateAndGetId(vendorUserName As String, vendorPassword As String, userName As String, password As String) As List(Of clsAuthenticateAndGetIdResult)
        Dim customerId As Integer? = Nothing
        ' The customer is checked only after the vendor's credentials pass. A failure of either
        ' leaves customerId Nothing, and the reason is discarded.
        If Vendor.Authenticate(vendorUserName, vendorPassword) Then customerId = CheckLogin(userName, password, Nothing)
        If Not customerId.HasValue Then Return New List(Of clsAuthenticateAndGetIdResult)
        Return VendorResults(customerId.Value)
    End Function

    ''' <summary>Like AuthenticateAndGetId, but a failure is one result with its reason, and the login is recorded.</summary>
    Public Shared Function AuthenticateAndGetCustomerInfo(vendorUserName As String, vendorPassword As String, userName As String, password As String, calledFrom As String) As List(Of clsAuthenticateAndGetIdResult)
        ' The message is preset, so when vendor authentication fails the caller sees the same
        ' InvalidLogin text as for bad customer credentials.
        Dim errorMessage As String = InvalidLogin
        Dim customerId As Integer? = Nothing
        If Vendor.Authenticate(vendorUserName, vendorPassword) Then customerId = CheckLogin(userName, password, errorMessage)
        ' The attempt is recorded with the vendor's user name before success and failure part
        ' ways.
        RecordLogin(customerId, userName, vendorUserName, calledFrom)
        If Not customerId.HasValue Then
            Return New List(Of clsAuthenticateAndGetIdResult) From {
                New clsAuthenticateAndGetIdResult With {.LoginSuccessful = False, .ErrorMessage = errorMessage}}
        End If
        Return VendorResults(customerId.Value)
    End Function

#End Region

#Region "Registration and updates"

    Public Shared Function RegisterNewUser(userName As String, password As String, emailAddress As String, firstName As String, lastName As String, oper As String) As Boolean
        ' The format checks come first, so the database lookup in UserNameExists runs only for a
        ' well-formed name. Any failure returns False and inserts nothing.
        If Not UserNameIsStrong(userName) OrElse Not PasswordIsStrong(password) OrElse Not IsValidEmail(emailAddress) OrElse UserNameExists(userName) Then
            Return False
        End If
        ' Each customer gets its own fresh salt, and it is stored next to the hash it produced.
        Dim salt As String = NewSalt()
        Db.Execute("insert into customer (username, passwordhash, passwordsalt, email, firstname, lastname, addoper, adddate) " &
                   "values (@username, @hash, @salt, @email, @firstname, @lastname, @oper, @now)",
                   "username", userName, "hash", HashPassword(password, salt), "salt", salt, "email", emailAddress,
                   "firstname", firstName, "lastname", lastName, "oper", oper, "now", ServiceLocator.DateTime.Now)
        Return True
    End Function

    ''' <summary>Registers the customer and links it to its TIMSS identifier, the master customer id.</summary>
    Public Shared Function RegisterNewUserAndSetIdentifier(userName As String, password As String, emailAddress As String, masterCustomerId As String, subCustomerId As Integer, oper As String) As Boolean
        ' The TIMSS link is set only after registration succeeded, and it uses masterCustomerId.
        If Not RegisterNewUser(userName, password, emailAddress, Nothing, Nothing, oper) Then Return False
        Vendor.SetTIMSSCustomerIdentifier(userName, masterCustomerId, oper)
        Return True
    End Function

    Private Shared Function UpdateCustomer(userName As String, assignments As String, oper As String, ParamArray parameters As Object()) As Boolean
        ' The caller's name/value pairs come first, then username, oper and now are appended.
        ' Assignments must not use those three parameter names for anything else.
        Dim all As New List(Of Object)(parameters)
        all.AddRange(New Object() {"username", userName, "oper", oper, "now", ServiceLocator.DateTime.Now})
        ' The assignments text is spliced into the SET list before the audit columns. The result
        ' is True when at least one customer row matched the user name, case ignored.
        Return Db.Execute("update customer set " & assignments & ", editoper = @oper, editdate = @now where lower(username) = lower(@username)", all.ToArray()) > 0
    End Function

    Public Shared Function UpdateEmail(userName As String, newEmailAddress As String, oper As String, ByRef errorText As String) As Boolean
        If Not IsValidEmail(newEmailAddress) Then
            errorText = "Email Address invalid."
            Return False
        End If
        ' Saving an address also clears changeemailrequired.
        If Not UpdateCustomer(userName, "email = @email, changeemailrequired = false", oper, "email", newEmailAddress) Then
            errorText = "Customer not found."
            Return False
        End If
        Return True
    End Function

    Public Shared Function UpdateUserName(userName As String, newUserName As String, oper As String, ByRef errorText As String) As Boolean
        If Not UserNameIsStrong(newUserName) Then
            errorText = "Invalid UserName."
            Return False
        End If
        Dim owner As Integer? = CustomerIdFromUserName(newUserName)
        ' A new name owned by the same customer is allowed, for example changing "Jane" to "jane".
        ' If the old name is unknown, the comparison with Nothing yields Nothing, which If treats
        ' as False, and UpdateCustomer then reports "Customer not found.".
        If owner.HasValue AndAlso owner <> CustomerIdFromUserName(userName) Then
            errorText = "The user name is already in use."
            Return False
        End If
        If Not UpdateCustomer(userName, "username = @newusername", oper, "newusername", newUserName) Then
            errorText = "Customer not found."
            Return False
        End If
        Return True
    End Function

    Public Shared Function UpdatePassword(userName As String, newPassword As String, oper As String) As Boolean
        If Not PasswordIsStrong(newPassword) Then Return False
        ' A fresh salt is made for every password change, so the same password gives a different
        ' stored hash each time.
        Dim salt As String = NewSalt()
        Return UpdateCustomer(userName, "passwordhash = @hash, passwordsalt = @salt", oper, "hash", HashPassword(newPassword, salt), "salt", salt)
    End Function

    ''' <summary>Disabling an account also ends its sessions.</summary>
    Public Shared Function UpdateDisableAccountFlag(userName As String, disableAccount As Boolean, oper As String) As Boolean
        ' Sessions are ended only after the flag was saved, and only when disabling. Enabling an
        ' account does not reopen its ended sessions.
        If Not UpdateCustomer(userName, "disableaccountflag = @flag", oper, "flag", disableAccount) Then Return False
        If disableAccount Then
            Db.Execute("update ssosession set enddate = @now where enddate is null and customerid = (select id from customer where lower(username) = lower(@username))",
                       "now", ServiceLocator.DateTime.Now, "username", userName)
        End If
        Return True
    End Function

#End Region

#Region "Password reset"

    ''' <summary>Mails a reset link when exactly one customer has the address.</summary>
    Public Shared Function SendPasswordReset(emailAddress As String, vendorIdentifier As String, vendorToken As String) As Boolean
        ' Zero or several customers with the address give False, and no mail is sent.
        If GetEmailAddressCount(emailAddress) <> 1 Then Return False
        Dim customer As New Customer()
        customer.LoadByEmailAddress(emailAddress)
        Return customer.MailPasswordReset(vendorIdentifier, vendorToken)
    End Function

    Public Shared Function SendPasswordResetByUserName(emailAddress As String, userName As String, vendorIdentifier As String, vendorToken As String) As Boolean
        Dim customer As New Customer()
        customer.Load(userName)
        ' The user name must exist and its stored address must equal the given one without regard
        ' to case. Otherwise no identifier is stored and nothing is mailed.
        If customer.UserName Is Nothing OrElse Not String.Equals(customer.Email, emailAddress, StringComparison.OrdinalIgnoreCase) Then Return False
        Return customer.MailPasswordReset(vendorIdentifier, vendorToken)
    End Function

    ''' <summary>After a registration with a random password, the member sets a password through the mailed link.</summary>
    Public Shared Function SendRandomPasswordReset(emailAddress As String, userName As String, vendorIdentifier As String, vendorToken As String) As Boolean
        Return SendPasswordResetByUserName(emailAddress, userName, vendorIdentifier, vendorToken)
    End Function

    ''' <summary>
    ''' Stores a single-use reset identifier and mails the link PasswordResetUrl?e=..&amp;p=..&amp;vi=..&amp;vt=..;
    ''' e is the address, encrypted with the vendor's key when vi names a vendor.
    ''' </summary>
    Private Function MailPasswordReset(vendorIdentifier As String, vendorToken As String) As Boolean
        ' The reset row is stored before the mail is sent, so a failed send still leaves the row
        ' in passwordreset.
        Dim resetIdentifier As String = Guid.NewGuid().ToString("N")
        Db.Execute("insert into passwordreset (resetidentifier, customerid, createdate) values (@reset, @customerid, @now)",
                   "reset", resetIdentifier, "customerid", Id, "now", ServiceLocator.DateTime.Now)
        Dim e As String = Email
        Dim vendor As Vendor = LoadVendor(vendorIdentifier)
        ' The plain address is used unless vendorIdentifier parses as a number and LoadVendor
        ' returns that vendor. In that case e carries the vendor's encryption of a Token of the
        ' address.
        If vendor IsNot Nothing Then e = vendor.Encrypt(New Token(Email))
        ' e, vi and vt are URL-escaped, and a Nothing vi or vt becomes an empty value. The
        ' hexadecimal reset identifier needs no escaping.
        Dim link As String = ServiceLocator.ConfigurationHandler.Read("PasswordResetUrl") &
            "?e=" & Uri.EscapeDataString(e) & "&p=" & resetIdentifier &
            "&vi=" & Uri.EscapeDataString(If(vendorIdentifier, "")) & "&vt=" & Uri.EscapeDataString(If(vendorToken, ""))
        Try
            ' SmtpClient() takes its host from the application's mail settings. The sender comes
            ' from the PasswordResetFrom setting, and the mail goes to the loaded customer's
            ' address.
            Using client As New SmtpClient()
                client.Send(New MailMessage(ServiceLocator.ConfigurationHandler.Read("PasswordResetFrom"), Email, "Password reset",
                                            "To set a new password for the user name " & UserName & ", open this link:" & vbCrLf & link))
            End Using
            Return True
        Catch ex As Exception
            ' Any send failure is logged under PASSWORDRESETMAIL and reported as False rather than
            ' thrown.
            LogHandler.LogMessage("PASSWORDRESETMAIL", ex)
            Return False
        End Try
    End Function

    Private Shared Function LoadVendor(vendorIdentifier As String) As Vendor
        Dim identifier As Integer
        ' A missing or non-numeric identifier means no vendor. An ApplicationException from Load
        ' also gives Nothing, while other exceptions pass on.
        If Not Integer.TryParse(vendorIdentifier, identifier) Then Return Nothing
        Try
            Dim vendor As New Vendor()
            vendor.Load(identifier)
            Return vendor
        Catch ex As ApplicationException
            Return Nothing
        End Try
    End Function

    ''' <summary>Sets the new password of the reset identifier's customer; each identifier is good once.</summary>
    Public Shared Function ResetPassword(resetIdentifier As String, newPassword As String) As Boolean
        ' Strength is checked before the identifier is consumed, so a weak password leaves the
        ' link usable for another try.
        If Not PasswordIsStrong(newPassword) Then Return False
        ' A single statement marks the identifier used and returns its customer's user name. An
        ' unknown or already used identifier gives Nothing.
        Dim userName As Object = Db.Scalar("update passwordreset r set used = true from customer c where r.resetidentifier = @reset and not r.used and c.id = r.customerid returning c.username",
                                           "reset", resetIdentifier)
        ' The new password is saved with "SSO" as editoper.
        Return userName IsNot Nothing AndAlso UpdatePassword(CStr(userName), newPassword, "SSO")
    End Function

    ''' <summary>Reads the e value of a reset link back: decrypted with the vendor's key when vi names a vendor.</summary>
    Public Shared Function Decrypt(value As String, vendorIdentifier As String) As String
        ' This follows MailPasswordReset: without a vendor, e was the plain address and comes back
        ' unchanged.
        Dim vendor As Vendor = LoadVendor(vendorIdentifier)
        If vendor Is Nothing Then Return value
        Return vendor.Decrypt(value).Value
    End Function

#End Region

#Region "Member system links"

    ''' <summary>The user name of the SSO login already linked to the TIMSS customer id, or Nothing.</summary>
    Public Shared Function GetPersonifyCustomerIfExist(TIMSSCustomerId As String) As String
        Dim customer As New Customer()
        customer.LoadByTIMSSCustomerId(TIMSSCustomerId)
        ' This is Nothing when no customer is linked, because Fill leaves UserName unset.
        Return customer.UserName
    End Function

    Public Shared Function DoesUserBelongToVendor(userName As String, vendorUserName As String) As DataTable
        ' The aliases give the columns their mixed-case names, and the id is cast to text. There
        ' is one row per link between this customer and that vendor, both matched without case.
        Return Db.Query("select c.username as UserName, c.email as Email, vc.vendorcustomerid as VendorCustomerId, v.username as VendorUserName, " &
                        "cast(c.id as text) as CustomerId from customer c join vendorcustomer vc on vc.customerid = c.id join vendor v on v.id = vc.vendorid " &
                        "where lower(c.username) = lower(@username) and lower(v.username) = lower(@vendor)",
                        "username", userName, "vendor", vendorUserName)
    End Function

    Private Shared Function DeleteByTIMSSCustomerIds(TIMSSCustomerIds As String(), ByRef errorText As String) As Boolean
        ' The String array goes in as a single array parameter for any(@ids). The count is of
        ' deleted customer rows, matched only through TIMSS vendor links.
        Dim deleted As Integer = Db.Execute("delete from customer where id in (select vc.customerid from vendorcustomer vc join vendor v on v.id = vc.vendorid " &
                                            "where v.istimssvendor and vc.vendorcustomerid = any(@ids))", "ids", TIMSSCustomerIds)
        ' No customer deleted, which includes an empty id list, counts as failure with this text.
        If deleted = 0 Then
            errorText = "No SSO customer has the given TIMSS customer identifier."
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes the SSO customers of the duplicates, given as their TIMSS customer identifiers:
    ''' &lt;DuplicateCustomers&gt;&lt;CustomerId&gt;M1001&lt;/CustomerId&gt;...&lt;/DuplicateCustomers&gt;.
    ''' </summary>
    Public Shared Function DeleteDuplicateCustomer(duplicateCustomerXml As String, oper As String, ByRef errorText As String) As Boolean
        Dim ids As New List(Of String)
        Try
            Dim document As New XmlDocument()
            document.LoadXml(duplicateCustomerXml)
            ' Every CustomerId element anywhere in the document is taken, trimmed. An XML error
            ' stops the method before anything is deleted.
            For Each node As XmlNode In document.GetElementsByTagName("CustomerId")
                ids.Add(node.InnerText.Trim())
            Next
        Catch ex As XmlException
            errorText = "The duplicate customer XML is not valid: " & ex.Message
            Return False
        End Try
        Return DeleteByTIMSSCustomerIds(ids.ToArray(), errorText)
    End Function

    ''' <summary>Deletes the SSO customer linked to the anonymized member (its TIMSS identifier is the master customer id).</summary>
    Public Shared Function DeleteAnonymizedCustomer(masterCustomerId As String, subCustomerId As String, oper As String, ByRef errorText As String) As Boolean
        ' Only masterCustomerId picks the customer to delete.
        Return DeleteByTIMSSCustomerIds(New String() {masterCustomerId}, errorText)
    End Function

#End Region

End Class
