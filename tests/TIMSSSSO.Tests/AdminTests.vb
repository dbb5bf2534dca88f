Imports System.Net
Imports System.Text.RegularExpressions
Imports TIMSSSSO.Business
Imports Xunit

''' <summary>The admin screens' jobs, through the running site as an administrator's browser uses them.</summary>
Public Class AdminTests
    Implements IDisposable

    ''' <summary>The prefix of every control name on the panel that Admin_SSO_IMS.aspx hosts.</summary>
    Private Const P As String = "SSOIMSConfiguration1$ctl00$"

    ''' <summary>Signs the seeded administrator in and opens the panel s; answers the browser.</summary>
    Friend Shared Function SignedInAdmin(Optional screen As String = "1") As Browser
        ' One Browser carries the whole sign-in, so the screen request at the end is made in the
        ' same browsing session that posted the credentials.
        Dim browser As New Browser()
        ' The login page is opened first, as a browser would, so the credentials are posted from
        ' that page's form.
        browser.Get("AdminLogin.aspx")
        browser.Post(MemberSiteTests.Form("txtUserName", Admin.UserName, "txtPassword", Admin.Password, "btnLogin", "Sign in"))
        ' The screen value goes into the s parameter: the tests here use 1 for the vendor list, 3
        ' for roles and 5 for customer roles.
        browser.Get("Admin_SSO_IMS.aspx?s=" & screen)
        Return browser
    End Function

    ''' <summary>What a browser posts from the page's visible form fields (not its buttons), by name.</summary>
    Private Shared Function Inputs(html As String) As Dictionary(Of String, String)
        ' Finds the double-quoted attribute and HTML-decodes it, or gives Nothing. The leading \s
        ' keeps "name" from matching inside a longer attribute such as data-name. For example,
        ' value="Smiths &amp; Co" reads back as "Smiths & Co".
        Dim attr = Function(tag As String, name As String) As String
                       Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
                       Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
                   End Function
        Dim fields As New Dictionary(Of String, String)
        ' Only text, checkbox and radio inputs are collected, and nameless or disabled ones are
        ' skipped. A text box with no value attribute posts "". A box or radio posts only when
        ' checked, with "on" when it has no value, as browsers send.
        For Each m As Match In Regex.Matches(html, "<input[^>]*>")
            Dim name As String = attr(m.Value, "name"), kind As String = attr(m.Value, "type")
            If name Is Nothing OrElse m.Value.Contains("disabled=") Then Continue For
            If kind = "text" Then fields(name) = If(attr(m.Value, "value"), "")
            If (kind = "checkbox" OrElse kind = "radio") AndAlso m.Value.Contains("checked=") Then fields(name) = If(attr(m.Value, "value"), "on")
        Next
        ' One line break right after the opening tag is dropped, as browsers drop it. The lazy
        ' match with Singleline takes multi-line text up to the first closing tag.
        For Each m As Match In Regex.Matches(html, "<textarea[^>]*name=""([^""]*)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' The selected option must be written exactly as selected="selected" followed by value.
        ' With none selected, a single-choice list falls back to its first option, as a browser
        ' posts it. A multiple list with nothing chosen is left out. Only the first selected
        ' option is taken.
        For Each m As Match In Regex.Matches(html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            Dim chosen As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not chosen.Success AndAlso Not m.Groups(1).Value.Contains("multiple") Then chosen = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            If chosen.Success Then fields(attr(m.Groups(1).Value, "name")) = WebUtility.HtmlDecode(chosen.Groups(1).Value)
        Next
        Return fields
    End Function

    ''' <summary>Posts the page's fields with the given panel fields (names without P; Nothing leaves a field out).</summary>
    Private Shared Function Submit(browser As Browser, ParamArray pairs As String()) As String
        ' Starts from everything the current page would post, so each call only names the fields
        ' it changes. This carries the last page's state forward from one step to the next.
        Dim fields As Dictionary(Of String, String) = Inputs(browser.Html)
        For Each pair In MemberSiteTests.Form(pairs)
            ' Event fields such as __EVENTTARGET keep their names. Every other name gets the panel
            ' prefix, so "txtName" posts as "SSOIMSConfiguration1$ctl00$txtName".
            Dim name As String = If(pair.Key.StartsWith("__"), pair.Key, P & pair.Key)
            ' A Nothing value removes the field, which is how a test unchecks a box: the browser
            ' then sends nothing for it.
            If pair.Value Is Nothing Then fields.Remove(name) Else fields(name) = pair.Value
        Next
        Return browser.Post(fields)
    End Function

    ''' <summary>Raises a postback event of a panel control, as its link or auto post back does.</summary>
    Private Shared Function Fire(browser As Browser, target As String, argument As String, ParamArray pairs As String()) As String
        ' Only the target gets the prefix, not the argument. Fire(browser, "grdVendorList",
        ' "EditRec$0") posts __EVENTTARGET=SSOIMSConfiguration1$ctl00$grdVendorList and
        ' __EVENTARGUMENT=EditRec$0. Extra pairs go after these, so a test can set the control's
        ' own new value in the same post, such as a list's choice before its change event.
        Return Submit(browser, {"__EVENTTARGET", P & target, "__EVENTARGUMENT", argument}.Concat(pairs).ToArray())
    End Function

    ''' <summary>
    ''' The value the page would post for a panel field. Nothing when the field is absent, disabled,
    ''' or an unchecked box.
    ''' </summary>
    Private Shared Function Field(browser As Browser, name As String) As String
        Dim value As String = Nothing
        Inputs(browser.Html).TryGetValue(P & name, value)
        Return value
    End Function

    ''' <summary>
    ''' The raw HTML of the named list up to its first closing tag, so tests can look for option
    ''' values in it. A list that is not found gives an empty string.
    ''' </summary>
    Private Shared Function Options(browser As Browser, name As String) As String
        Return Regex.Match(browser.Html, "<select[^>]*name=""" & Regex.Escape(P & name) & """.*?</select>", RegexOptions.Singleline).Value
    End Function

    ''' <summary>
    ''' Matches only the start of the alert text, so a message prefix is enough.
    ''' </summary>
    Private Shared Function Alerted(browser As Browser, message As String) As Boolean
        Return browser.Html.Contains("<script>alert('" & message)
    End Function

#Region "Sign-in gate"

    ''' <summary>
    ''' An unsigned request for a screen is sent to the login page. A good sign-in redirects to the
    ''' screen page, whose followed response mentions screen 5 and holds the vendor grid.
    ''' </summary>
    <Fact>
    Public Sub AdministratorSignsInToTheAdminScreens()
        Dim browser As New Browser()
        browser.Get("Admin_SSO_IMS.aspx?s=1")
        Assert.Equal(Browser.Root & "AdminLogin.aspx", browser.Location)
        browser.Get("AdminLogin.aspx")
        browser.Post(MemberSiteTests.Form("txtUserName", Admin.UserName, "txtPassword", Admin.Password, "btnLogin", "Sign in"))
        Assert.Equal(Browser.Root & "Admin_SSO_IMS.aspx", browser.Location)
        Assert.Contains("Admin_SSO_IMS.aspx?s=5", browser.Follow())
        Assert.Contains("grdVendorList", browser.Html)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SignInRefusesAWrongPasswordAndAVendorThatIsNoAdministrator(otherVendor As Boolean)
        ' False tries the administrator with a wrong password. True tries an ordinary vendor with
        ' its right password. Both must get the same refusal and leave no way into the screens.
        Dim v As Vendor = If(otherVendor, NewVendor(), Admin)
        Dim browser As New Browser()
        browser.Get("AdminLogin.aspx")
        browser.Post(MemberSiteTests.Form("txtUserName", v.UserName, "txtPassword", If(otherVendor, v.Password, "wrong" & v.Password), "btnLogin", "Sign in"))
        Assert.Contains("or the vendor is not an administrator.", browser.Html)
        browser.Get("Admin_SSO_IMS.aspx?s=1")
        Assert.Equal(Browser.Root & "AdminLogin.aspx", browser.Location)
    End Sub

#End Region

#Region "Vendors and vendor e-mail"

    ''' <summary>Opens the vendor list narrowed by the search text.</summary>
    Private Shared Function VendorList(search As String) As Browser
        ' The search runs on screen 1, so the returned browser shows the narrowed vendor grid.
        Dim browser As Browser = SignedInAdmin()
        Submit(browser, "txtSearchVendor", search, "btnImgBtnGo", "Go")
        Return browser
    End Function

    ''' <summary>
    ''' Each grid row carries one EditRec$n postback, so counting those counts the rows found.
    ''' </summary>
    <Fact>
    Public Sub SearchTextNarrowsTheVendorListAndMatchesAQuoteLiterally()
        Dim v As Vendor = NewVendor()
        ' The name is given an apostrophe so the search must treat the quote as text.
        Db.Execute("update vendor set name = @name where id = @id", "name", "O'Brien " & v.UserName, "id", v.Id)
        Dim browser As Browser = SignedInAdmin()
        ' The upper-cased user name must still find the vendor. The exact name with the apostrophe
        ' finds one row. The name with an extra x finds none.
        For Each search As String In {v.UserName.ToUpper(), "O'Brien " & v.UserName, "O'Brien x" & v.UserName}
            Submit(browser, "txtSearchVendor", search, "btnImgBtnGo", "Go")
            Assert.Equal(If(search.Contains("x"), 0, 1), Regex.Matches(browser.Html, "EditRec\$\d+").Count)
        Next
        ' The last search found no row, so the empty-grid text is expected.
        Assert.Contains("No vendors found.", browser.Html)
    End Sub

    ''' <summary>
    ''' Builds a vendor entirely through the screen, then proves the stored keys and date work by
    ''' signing a member in through it.
    ''' </summary>
    <Fact>
    Public Sub NewVendorWithGeneratedKeysAndCalendarDateSignsAMemberIn()
        Dim name As String = Unique("admvendor")
        Dim startDate As New Date(Date.Today.Year, Date.Today.Month, 1)
        Dim browser As Browser = SignedInAdmin()
        Submit(browser, "btnImgNew", "New")
        Submit(browser, "txtName", name, "txtIdentifier", Unique(""), "txtEditUserName", name, "txtEditEmailAddress", name & "@vendor.example", "btnNewPassword", "New password")
        Submit(browser, "btnNewBlock", "New block")
        ' Both keys are generated as 32 upper-case hex characters.
        Assert.Matches("^[0-9A-F]{32}$", Field(browser, "txtEditPassword"))
        Assert.Matches("^[0-9A-F]{32}$", Field(browser, "txtEditBlock"))
        ' Opens the calendar so its day cells can be posted back.
        Submit(browser, "btnStartDate", "Calendar")
        Assert.Contains("License Start Date", browser.Html)
        ' The argument is the day count from 1 January 2000, the form an ASP.NET Calendar posts
        ' for a day. For example, 31 January 2000 is sent as "30".
        Fire(browser, "Calendar1", (startDate - New Date(2000, 1, 1)).Days.ToString())
        Assert.Equal(startDate, CDate(Field(browser, "txtEditStartDate")))
        ' The generated password is read before saving so it can be compared with the stored
        ' vendor.
        Dim password As String = Field(browser, "txtEditPassword")
        Submit(browser, "btnVendorSave", "Save")

        Dim v As New Vendor()
        v.Load(name)
        Assert.Equal(password, v.Password)
        Assert.Equal(startDate, CDate(Db.Scalar("select licensestartdate from vendor where id = @id", "id", v.Id)))
        ' A member signing in through the new vendor is sent to the vendor URL with a ct customer
        ' token that the vendor's keys accept.
        Dim member As Browser = MemberSiteTests.SignIn(v, NewCustomer())
        Assert.StartsWith(VendorUrl & "?ct=", member.Location)
        Assert.NotNull(CustomerTokenFrom(v, member.Location))
    End Sub

    ''' <summary>
    ''' The vendor starts with a grant for SSOCustomerGet only. Its name gets an apostrophe to show
    ''' that saving an edit keeps a quoted name.
    ''' </summary>
    <Fact>
    Public Sub EditChangesTheEmailAndGrantsAWebService()
        Dim v As Vendor = NewVendor("SSOCustomerGet")
        Db.Execute("update vendor set name = @name where id = @id", "name", "O'Neil " & v.UserName, "id", v.Id)
        Dim strong As String = CStr(Db.Scalar("select id from webservice where name = 'SSOCustomerPasswordIsStrong'"))
        Dim credentials As Object() = {"vendorUsername", v.UserName, "vendorPassword", v.Password, "Password", "secret123"}
        ' The service is refused before the grant is given.
        Assert.Throws(Of SoapFault)(Sub() Soap("SSOCustomerPasswordIsStrong", credentials))

        Dim browser As Browser = VendorList(v.UserName)
        ' EditRec$0 opens the first grid row, the only one this search finds.
        Fire(browser, "grdVendorList", "EditRec$0")
        Assert.Equal(v.UserName, Field(browser, "txtEditUserName"))
        ' Selecting the service and pressing the ">" button moves it into the granted list, which
        ' is saved together with the e-mail.
        Submit(browser, "lstAvailableServices", strong, "ImgBtnSel", ">")
        Assert.Contains("SSOCustomerPasswordIsStrong", Options(browser, "lstGrantWebServices"))
        Submit(browser, "txtEditEmailAddress", "edited-" & v.UserName & "@vendor.example", "btnVendorSave", "Save")

        Assert.Equal("edited-" & v.UserName & "@vendor.example O'Neil " & v.UserName, CStr(Db.Scalar("select emailaddress || ' ' || name from vendor where id = @id", "id", v.Id)))
        ' After the save the new grant works, the earlier SSOCustomerGet grant still works, and an
        ' ungranted service is still denied.
        Assert.Equal("", Soap("SSOCustomerPasswordIsStrong", credentials).Value)
        Assert.NotNull(Soap("SSOCustomerGet", "vendorUsername", v.UserName, "vendorPassword", v.Password, "TIMSSCustomerId", "none"))
        Dim refused As SoapFault = Assert.Throws(Of SoapFault)(Sub() Soap("SSOCustomerLogout", "vendorUsername", v.UserName, "vendorPassword", v.Password, "customerToken", "x"))
        Assert.Contains("Access denied", refused.Message)
    End Sub

    <Fact>
    Public Sub DeleteIsRefusedWhileTheVendorHasGrantsAndDoneWithout()
        Dim granted As Vendor = NewVendor(), plain As Vendor = NewVendor()
        ' Removing the grant rows directly leaves this vendor with no grants, so only this one may
        ' be deleted.
        Db.Execute("delete from vendorwebservicesecurity where vendorid = @id", "id", plain.Id)
        Dim browser As Browser = Nothing
        For Each v As Vendor In {granted, plain}
            browser = VendorList(v.UserName)
            ' ctl02 names the first data row of the grid, and its link selects that row for the
            ' delete button.
            Fire(browser, "grdVendorList$ctl02$lnkSelectRec", "")
            Submit(browser, "btnImgDelete", "Delete selected")
            Assert.Equal(v Is granted, Alerted(browser, "Cannot Delete Vendor"))
            Assert.Equal(If(v Is granted, 1L, 0L), CLng(Db.Scalar("select count(*) from vendor where id = @id", "id", v.Id)))
        Next
        ' The loop ends on the plain vendor, whose deletion empties the list.
        Assert.Contains("No vendors found.", browser.Html)
        ' With no row left to select, a delete asks for a selection instead.
        Submit(browser, "btnImgDelete", "Delete selected")
        Assert.True(Alerted(browser, "Please Select a row"))
    End Sub

    ''' <summary>
    ''' The export answers the grid rows as plain table cells, without the edit postback links.
    ''' </summary>
    <Fact>
    Public Sub ExportAnswersTheListAsAnExcelAttachment()
        Dim v As Vendor = NewVendor()
        Dim browser As Browser = VendorList(v.UserName)
        Submit(browser, "btnImgExport", "Export to Excel")
        Assert.Equal("attachment;filename=VendorList.xls", browser.Headers("content-disposition"))
        Assert.Contains("<td>" & v.UserName & "</td>", browser.Html)
        Assert.DoesNotContain("EditRec", browser.Html)
    End Sub

    <Fact>
    Public Sub EmailLinkOpensTheMailPanelAlertsABadAddressAndSendsFromTheAdministrator()
        Dim v As Vendor = NewVendor()
        Dim address As String = v.UserName & "@vendor.example"
        Db.Execute("update vendor set emailaddress = @address where id = @id", "address", address, "id", v.Id)
        Dim browser As Browser = VendorList(v.UserName)
        ' The e-mail link redirects to screen 2 with the vendor's address filled in.
        Fire(browser, "grdVendorList$ctl02$lnkEmail", "")
        Assert.StartsWith(Browser.Root & "Admin_SSO_IMS.aspx?s=2", browser.Location)
        browser.Follow()
        Assert.Equal(address, Field(browser, "txtTo"))
        ' Firing the To box's change with a bad address raises the alert before any send.
        Fire(browser, "txtTo", "", "txtTo", "not an address")
        Assert.True(Alerted(browser, "Invalid Email Address"))
        Submit(browser, "txtTo", address, "txtSubject", "Licence " & v.UserName, "txtMessage", "Your licence is renewed.", "btnSend", "Send")
        Assert.False(Alerted(browser, "Invalid Email Address"))
        ' The sent mail is read back by its recipient and must come from the administrator's
        ' address.
        Dim mail As String = MailTo(address)
        Assert.Contains("From: ssoadmin@sso.example", mail)
        Assert.Contains("Subject: Licence " & v.UserName, mail)
    End Sub

#End Region

#Region "Roles"

    ''' <summary>
    ''' Roles created by this test object. xUnit makes a new object for each test and disposes it
    ''' afterwards, so each test's roles are deleted when it ends.
    ''' </summary>
    Private ReadOnly Roles As New List(Of String)

    ''' <summary>A role on the subscriptions table with its end-of-day detail, removed after the test.</summary>
    Private Function NewRole() As String
        Dim id As String = Unique("ARole")
        Roles.Add(id)
        ' One statement adds the role and its end-of-day ('E') detail through a CTE. The detail
        ' runs every 86400 seconds, one day, and only for rows with status 'A'.
        Db.Execute("with r as (insert into imsrole (roleid, roledescription, roletablesource, customerkeytemplate, accessleveltype, rolestarttime) " &
                   "values (@id, 'Readers of ' || @id, 'subscriptions', 'memberid | productcode', 0, '2026-12-01 08:00') returning roleid) " &
                   "insert into imsroledetail (roleid, updatetype, sqlcriteria, runinterval) select roleid, 'E', 'status = ''A''', 86400 from r", "id", id)
        Return id
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Execute("delete from imsrole where roleid = any(@ids)", "ids", Roles.ToArray())
    End Sub

    ''' <summary>
    ''' Screen 3 is the role screen, and the New role button clears it for a new role.
    ''' </summary>
    Private Shared Function NewRoleScreen() As Browser
        Dim browser As Browser = SignedInAdmin("3")
        Submit(browser, "btnNew2", "New role")
        Return browser
    End Function

    <Fact>
    Public Sub RoleIsCreatedSelectedEditedAndDeleted()
        Dim id As String = Unique("ARole")
        Roles.Add(id)
        Dim browser As Browser = NewRoleScreen()
        Assert.Contains("value=""subscriptions""", Options(browser, "cboRoleTable"))
        ' Choosing the table posts back, and that postback fills the column lists from the chosen
        ' table.
        Fire(browser, "cboRoleTable", "", "cboRoleTable", "subscriptions")
        Assert.Contains("value=""productcode""", Options(browser, "cbocolumnList"))
        ' The description has an ampersand and an apostrophe so the round trip through the
        ' database and the page is tested for both.
        Submit(browser, "txtRoleID", id, "txtRoleDescr", "Smiths & Co's readers", "cbocolumnList", "memberid", "cboSubIDColumn", "productcode",
               "cboCusLevel", "1", "radStartDate", "2026-12-01 08:00", "mlEODCustomCriteria", "status = 'A'",
               "txtEODScheduleEvery", "2", "cboEODEvery", "60", "btnSave", "Save")
        Assert.Equal("subscriptions memberid | productcode 1", CStr(Db.Scalar("select roletablesource || ' ' || customerkeytemplate || ' ' || accessleveltype from imsrole where roleid = @id", "id", id)))
        ' The stored interval is the count times the unit value times 60, in seconds: 2 × 60 × 60
        ' = 7200.
        Assert.Equal("status = 'A' 7200", CStr(Db.Scalar("select sqlcriteria || ' ' || runinterval from imsroledetail where roleid = @id and updatetype = 'E'", "id", id)))

        ' A fresh screen is opened so the role is shown from the database, not from the page's own
        ' state.
        browser = SignedInAdmin("3")
        Submit(browser, "txtRoleIdSearch", id, "btnQueryRole1", "Search")
        Fire(browser, "grdIMSRoleList", "Select$0")
        Dim shown As String() = {"txtRoleID", "txtRoleDescr", "cboRoleTable", "cbocolumnList", "cboSubIDColumn", "cboCusLevel", "radStartDate", "mlEODCustomCriteria", "txtEODScheduleEvery", "cboEODEvery"}.Select(Function(n) Field(browser, n)).ToArray()
        Assert.Equal({id, "Smiths & Co's readers", "subscriptions", "memberid", "productcode", "1", "2026-12-01 08:00", "status = 'A'", "2", "60"}, shown)
        ' Saving the selected role is an edit: 3 × 60 × 60 = 10800, and editoper is set as well as
        ' addoper.
        Submit(browser, "txtEODScheduleEvery", "3", "btnSave", "Save")
        Assert.Equal(10800, CInt(Db.Scalar("select runinterval from imsroledetail where roleid = @id", "id", id)))
        Assert.Equal(Admin.UserName & " " & Admin.UserName, CStr(Db.Scalar("select addoper || ' ' || editoper from imsrole where roleid = @id", "id", id)))

        Submit(browser, "btnDelete", "Delete")
        ' Deleting the role also removes its detail rows.
        Assert.Equal(0L, CLng(Db.Scalar("select (select count(*) from imsrole where roleid = @id) + (select count(*) from imsroledetail where roleid = @id)", "id", id)))
    End Sub

    <Fact>
    Public Sub NewRoleWhoseInclusionQueryFailsIsStoredAndSavedAgainAsAnEdit()
        Dim id As String = Unique("ARole")
        Roles.Add(id)
        Dim browser As Browser = NewRoleScreen()
        Fire(browser, "cboRoleTable", "", "cboRoleTable", "subscriptions")
        ' Inclusion takes the new role to the inclusion panel, after which its inclusion ('I')
        ' criteria are saved.
        Submit(browser, "txtRoleID", id, "txtRoleDescr", "Inclusion", "cbocolumnList", "memberid", "cboSubIDColumn", "productcode",
               "radStartDate", "2026-12-01 08:00", "mlEODCustomCriteria", "status = 'A'", "txtEODScheduleEvery", "1", "btnInclusion", "Inclusion")
        Submit(browser, "mlIncCustomCriteria", "nosuchcolumn = 1", "txtIncScheduleEvery", "1", "btnINCSave", "Save role")
        ' The database's error for the bad criteria is shown on the page, with its quotes
        ' HTML-encoded.
        Assert.Contains("column &quot;nosuchcolumn&quot; does not exist", browser.Html)
        ' The second save must update the role already stored, not refuse it as a duplicate id.
        Submit(browser, "mlIncCustomCriteria", "status = 'B'", "btnINCSave", "Save role")
        Assert.False(Alerted(browser, "Role Id: " & id & "already Exists."))
        Assert.Equal("status = 'B'", CStr(Db.Scalar("select sqlcriteria from imsroledetail where roleid = @id and updatetype = 'I'", "id", id)))
    End Sub

    <Fact>
    Public Sub RoleSearchListsAllRolesFindsByDescriptionOrAlertsNoRecords()
        Dim id As String = NewRole()
        Dim browser As Browser = SignedInAdmin("3")
        Submit(browser, "btnQueryRole1", "Search")
        Assert.Contains("<td>" & id & "</td>", browser.Html)
        ' An empty search lists every role, at most 50 rows on the page, one Select$n postback
        ' each.
        Assert.Equal(Math.Min(50L, CLng(Db.Scalar("select count(*) from imsrole"))), CLng(Regex.Matches(browser.Html, "Select\$\d+").Count))
        ' The description is searched in lower case, so the match must ignore case.
        Submit(browser, "txtRoleDescrSearch", "readers of " & id.ToLower(), "btnQueryRole1", "Search")
        Assert.Equal(1, Regex.Matches(browser.Html, "Select\$\d+").Count)
        ' The description search box is cleared so that only the missing id is searched.
        Submit(browser, "txtRoleIdSearch", "none-" & id, "txtRoleDescrSearch", "", "btnQueryRole1", "Search")
        Assert.True(Alerted(browser, "No Records Found"))
    End Sub

    <Fact>
    Public Sub CheckQueryRunsTheCriteriaOnTheMemberDatabase()
        Dim browser As Browser = NewRoleScreen()
        ' Choosing the members table runs the criteria against the member database.
        Fire(browser, "cboRoleTable", "", "cboRoleTable", "members")
        Submit(browser, "cbocolumnList", "memberid", "mlEODCustomCriteria", "lastname = 'Smith'", "btnEODCheckQuery", "Check query")
        Assert.Contains("SQL executed sucessfully.", browser.Html)
        Submit(browser, "mlEODCustomCriteria", "nosuchcolumn = 1", "btnEODCheckQuery", "Check query")
        Assert.Contains("Error: ", browser.Html)
        Assert.Contains("column &quot;nosuchcolumn&quot; does not exist", browser.Html)
    End Sub

    ''' <summary>
    ''' The id comes from NewRole, so a second new role with it must be refused and the stored
    ''' description left as it was.
    ''' </summary>
    <Fact>
    Public Sub NewRoleWithAnExistingIdIsRefused()
        Dim id As String = NewRole()
        Dim browser As Browser = NewRoleScreen()
        Submit(browser, "txtRoleID", id, "txtRoleDescr", "Other", "btnSave", "Save")
        Assert.True(Alerted(browser, "Role Id: " & id & "already Exists."))
        Assert.Equal("Readers of " & id, CStr(Db.Scalar("select roledescription from imsrole where roleid = @id", "id", id)))
    End Sub

    <Fact>
    Public Sub JobsOfTheSelectedRoleShowAndAreDeleted()
        Dim id As String = NewRole()
        ' The job is inserted directly so that selecting the role must show it.
        Db.Execute("insert into imsjobs (roleid, jobupdatetype, jobstatus, jobstarttime, comment) values (@id, 'E', 'Success', now(), @comment)", "id", id, "comment", "job of " & id)
        Dim browser As Browser = SignedInAdmin("3")
        Submit(browser, "txtRoleIdSearch", id, "btnQueryRole1", "Search")
        Fire(browser, "grdIMSRoleList", "Select$0")
        Assert.Contains("job of " & id, browser.Html)
        ' Deleting the jobs takes them off the page and out of the table.
        Submit(browser, "butDeleteJobEOD", "Delete jobs")
        Assert.DoesNotContain("job of " & id, browser.Html)
        Assert.Equal(0L, CLng(Db.Scalar("select count(*) from imsjobs where roleid = @id", "id", id)))
    End Sub

#End Region

#Region "Customer roles"

    <Fact>
    Public Sub CustomerSearchNeedsAField()
        ' Screen 5 searches customers, and a search with every field empty is refused.
        Dim browser As Browser = SignedInAdmin("5")
        Submit(browser, "btnGo", "Search")
        Assert.True(Alerted(browser, "One of the following Fields"))
    End Sub

    <Fact>
    Public Sub RoleIsAssignedFlaggedClearedAndRemoved()
        Dim timssId As String = Unique("T")
        Dim userName As String = NewCustomer(timssId)
        Dim role As String = NewRole()
        ' Both flags are read as "override|disabled". The result is Nothing once the role's
        ' customer row is gone.
        Dim flags = Function() CStr(Db.Scalar("select manualoverride || '|' || disabled from imsrolecustomer where roleid = @role", "role", role))
        Dim browser As Browser = SignedInAdmin("5")
        ' Searching by user name lists the customer, and selecting the row loads its TIMSS id and
        ' the roles it can still get.
        Submit(browser, "txtUserName", userName, "btnGo", "Search")
        Assert.Contains("<td>" & userName & "</td>", browser.Html)
        Fire(browser, "grdSSOSearchList", "Select$0")
        Assert.Equal(timssId, Field(browser, "txtCustomerId"))
        Assert.Contains("value=""" & role & """", Options(browser, "cboAvailableRoles"))

        Submit(browser, "cboAvailableRoles", role, "btnAssign", "Assign")
        Assert.Equal("0|0", flags())
        Assert.Equal(Admin.UserName, CStr(Db.Scalar("select addoper from imsrolecustomer where roleid = @role", "role", role)))
        Assert.DoesNotContain("value=""" & role & """", Options(browser, "cboAvailableRoles"))
        ' ctl02 is the first data row of the assigned-roles grid. Each box posts back on its own,
        ' and its value is saved at once.
        Const Override As String = "grdCusRole$ctl02$chkRowManualOverride", Disabled As String = "grdCusRole$ctl02$chkRowDisabled"
        ' Firing with "on" checks the box. Firing with Nothing leaves it out of the post, which
        ' unchecks it.
        Fire(browser, Override, "", Override, "on")
        Fire(browser, Disabled, "", Disabled, "on")
        Assert.Equal("1|1", flags())
        Fire(browser, Override, "", Override, Nothing)
        Fire(browser, Disabled, "", Disabled, Nothing)
        Assert.Equal("0|0", flags())

        ' Removing the role deletes the customer row and puts the role back in the available list.
        Submit(browser, "grdCusRole$ctl02$btnRemove", "Remove")
        Assert.Null(flags())
        Assert.Contains("value=""" & role & """", Options(browser, "cboAvailableRoles"))
    End Sub

#End Region

End Class
