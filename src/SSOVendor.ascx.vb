Imports System
Imports System.Data
Imports TIMSSSSO.Business
Imports System.Web
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


''' <summary>
''' Lists vendor records in a grid filtered by a search box and two drop-downs, and lets an operator
''' view, create, edit or delete a vendor and choose which web services it may use. Every request
''' reloads the vendor query into oVendorListDataSet through PopulateGridView, and the row handlers
''' then read table 2 of that dataset by grid row index, so grid rows and dataset rows must stay in
''' the same order. MultiView1 changes screens by relative steps: +1 from the list to the read-only
''' view, +2 to the edit screen, and the back buttons subtract the same amounts. Saves go through
''' SSODataAccess, and web-service grants are written only after a list-box move has set txtEdited
''' to "True".
''' </summary>
Public MustInherit Class SSOVendor
    Inherits System.Web.UI.UserControl

    ''##SECTION BEGIN
    ''Variable Declaration
    Private oVendorListDataSet As DataSet '' Declare DataSet Object that will hold List of All Forms

    Private _Available As ArrayList '' Items that have not yet been allocated for users to choose
    Private _Assigned As ArrayList '' Items that have already been allocated to User so user can select
    ''' <summary>
    ''' Set by LoadVendorSerives; a row goes to the granted list box only when VendorId is not null
    ''' and GrantAccess is 1.
    ''' </summary>
    Private _arrWebServices As DataTable '' Holds the data to populate listboxes for available and assigned web services
    ''' <summary>
    ''' Passed as the operator name to CreateVendor and to the grant and deny calls; nothing in this
    ''' control changes it.
    ''' </summary>
    Private User As String = "Admin"
    Private oSSODataAccess As SSODataAccess

    ''The following placeholder declaration is required by the Web Form Designer
    Private designerPlaceholderDeclaration As System.Object

    ''##SECTION END
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request before any click or row event, so the dataset is rebuilt from the
        ' current filter values before a handler indexes it.
        Try

            ' Instance fields do not survive between requests, so the data access object is
            ' created again on each request.
            If oSSODataAccess Is Nothing Then
                oSSODataAccess = New SSODataAccess
            End If
            ' On the first request the drop-downs are bound first, so their Text is "[ALL]" when
            ' the where clause is built and no name filter is applied.
            If (Not IsPostBack) Then

                ''Bind the dropdown list for Usernames
                Me.PopulateDropDownList()

                ''Populate grid view with all available roles
                Me.PopulateGridView(Me.BuildWhereClause(Me.txtSearchVendor.Text, Me.cboUserName.Text, Me.cboVendorName.Text))
                ' View 0 is the vendor list; every other screen change is counted relative to it.
                Me.MultiView1.ActiveViewIndex = 0

            Else
                ''Bind the grid if page not been initialized before 
                Me.PopulateGridView(Me.BuildWhereClause(Me.txtSearchVendor.Text, Me.cboUserName.Text, Me.cboVendorName.Text))
            End If

        Catch ex As Exception
            ''Throw error back to user control/Page
            Throw ex
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''You cannot trigger a buttons click event programatically.
    ''Therefore I am using this little ugly trick to 'fire off the event'. 
    Private Sub btnImgBtnGo_Load(sender As Object, e As EventArgs) Handles btnImgBtnGo.Load
        ' This handler runs on every request, not only when the button is clicked, so the grid and
        ' dataset are bound a second time after Page_Load with the same filter and a click needs
        ' no handler of its own.
        PopulateGridView(BuildWhereClause(Me.txtSearchVendor.Text, Me.cboUserName.Text, Me.cboVendorName.Text))
    End Sub

    ''' <summary>
    ''' Sends a fixed column list, the where clause, sort, page number and page size to
    ''' GetVendorList, then binds the grid to table 2 of the result. The defaults give every row
    ''' ("1=1"), sorted by Name ascending, page 1 with 50 rows.
    ''' </summary>
    Public Function PopulateGridView(Optional sWhere As string = "1=1", 
                                     Optional sSort As string = "Name asc", 
                                     Optional nNoPages As Integer = 1,
                                     Optional nPageSize As Integer = 50
                                     ) As Boolean

        ''1. Declare local variables
        Dim Sql As String

        ''2. Set all local variables
        Sql = "Select Id, " & 
              "Name, " & 
              "Identifier,  " & 
              "UserName, " & 
              "Password, " & 
              "Block, " & 
              "LicenseKey, " & 
              "LicenseStartDate, " & 
              "LicenseEndDate, " & 
              "LoginRedirectURL, " & 
              "KillSessionUrl, " & 
              "EnableKillSessionUrl, " & 
              "AddOper, " & 
              "AddDate, " & 
              "EditOper, " & 
              "EditDate, " & 
              "ConcurrencyId, " & 
              "IsTIMSSVendor, " & 
              "IsAdminVendor, " & 
              "EmailAddress " & 
              "from vendor"

        ' Any failure from data access or binding is rethrown to the caller.
        Try

            ''3. Perform code that will do the required function of the method/procedure
            If sWhere <> "" Then
                oVendorListDataSet = Me.oSSODataAccess.GetVendorList(Sql, sWhere, sSort, nNoPages, nPageSize)
            Else
                oVendorListDataSet = Me.oSSODataAccess.GetVendorList(Sql, sWhere, sSort, nNoPages, nPageSize)
            End If

            ' Table 2 is the table both shown here and read by every row lookup in this control.
            Me.grdVendorList.DataSource = oVendorListDataSet.Tables(2)
            Me.grdVendorList.DataBind()

        Catch ex As Exception
            ''7. Throw an error if you want to the calling procdure
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Turns the search text and one drop-down choice into a SQL predicate. The user name filter
    ''' takes precedence over the vendor name filter. Example: search "ab", user "[ALL]", vendor
    ''' "Acme" gives "Name = 'Acme' and Name+UserName like '%ab%'"; blank search with both at
    ''' "[ALL]" gives "1=1".
    ''' </summary>
    Public Function BuildWhereClause(Optional sSearch As string = "1=1", 
                                     Optional sUserName As string = "", 
                                     Optional sVendorName As string = "") As string

        ''1. Declare local variables


        ''2. Set all local variables
        If sSearch = "" Then sSearch = "1=1" : BuildWhereClause = sSearch
        ' "[ALL]" is the item PopulateDropDownList puts at index 0; mapping it to "" drops that
        ' filter.
        If sUserName = "[ALL]" Then sUserName = ""
        If sVendorName = "[ALL]" Then sVendorName = ""

        ''Double the quotes so the values stay inside their SQL literals
        sSearch = Replace(sSearch, "'", "''")
        ' Example: O'Neil becomes O''Neil. The "1=1" marker has no quotes, so the checks below
        ' still see it unchanged.
        sUserName = Replace(sUserName, "'", "''")
        sVendorName = Replace(sVendorName, "'", "''")

        ''3. Perform code that will do the required function of the method/procedure

        ''Build for UserName - 1 Above All others
        If sUserName <> "" Then
            ' Name and UserName are concatenated before matching, so with Name "Acme" and UserName
            ' "bob" the search "meb" matches across the join.
            If sSearch <> "1=1" And sUserName <> "" Then
                Return "UserName = '" & sUserName & "' and Name+UserName like '%" & sSearch & "%'"
            ElseIf sSearch = "1=1" And sUserName <> "" Then
                Return "UserName = '" & sUserName & "'"
            End If
            Exit Function
        End If

        ''Build for VendorName
        If sVendorName <> "" Then
            ' Reached only when no user name was chosen.
            If sSearch <> "1=1" And sVendorName <> "" Then
                Return "Name = '" & sVendorName & "' and Name+UserName like '%" & sSearch & "%'"
            ElseIf sSearch = "1=1" And sVendorName <> "" Then
                Return "Name = '" & sVendorName & "'"
            End If
            Exit Function
        End If


        ''Build General Where Clause
        If sSearch = "1=1" Then Return sSearch

        ' Reached only when neither drop-down filter is set.
        If sSearch <> "1=1" Then
            Return "Name+UserName like '%" & sSearch & "%'"
        End If

    End Function

    ''' <summary>
    ''' Binds each drop-down to the default view of table 1 of its dataset and puts "[ALL]" at the
    ''' top. Any failure is rethrown as an ApplicationException carrying the full text of the
    ''' original exception.
    ''' </summary>
    Public Function PopulateDropDownList() As Boolean
        ''1. Declare local variables

        Dim DatasetUserName As DataSet
        Dim DatasetVendorName As DataSet

        ''2. Set all local variables

        Try

            ''3. Perform code that will do the required function of the method/procedure
            DatasetUserName = oSSODataAccess.PopulateUserNameList
            ' Called only on the first request, so on postbacks the lists depend on their
            ' persisted items and selection.
            DatasetVendorName = oSSODataAccess.PopulateVendorNameList

            ''4. Return the values if function 
            Me.cboUserName.DataSource = DatasetUserName.Tables(1).DefaultView
            Me.cboUserName.DataBind()
            ' Inserted after DataBind, because binding replaces the item list and would remove it.
            Me.cboUserName.Items.Insert(0, "[ALL]")

            ''Populate vendors
            Me.cboVendorName.DataSource = DatasetVendorName.Tables(1).DefaultView
            Me.cboVendorName.DataBind()
            Me.cboVendorName.Items.Insert(0, "[ALL]")

        Catch ex As Exception
            ''7. Throw an error if you want to the calling procdure
            Throw New ApplicationException(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' CommandArgument carries the grid row index, used as the row number in table 2; this holds
    ''' only while the grid and dataset come from the same query in the same order.
    ''' </summary>
    Private Sub grdVendorList_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdVendorList.RowCommand
        ' Get imagebutton clicked
        Dim nRowIndex As Integer = Convert.ToInt32(e.CommandArgument)

        ' Code the various commands you will allow for row operations
        If (e.CommandName = "View") Then
            ' Convert.ToString turns a DBNull column into an empty string, so null fields show as
            ' blank boxes.
            txtViewName.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("Name"))
            txtViewIdentifier.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("Identifier"))
            txtViewUserName.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("UserName"))
            txtViewPassword.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("id"))
            txtViewLicenseKey.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("LicenseKey"))
            txtViewLicenseStartDate.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("LicenseStartDate"))
            txtViewLicenseEndDate.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("LicenseEndDate"))
            txtViewLoginRedirectURL.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("LoginRedirectURL"))
            txtViewKillSessionURL.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("KillSessionUrl"))
            txtViewEnableKillSessionURL.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("EnableKillSessionUrl"))
            txtViewAddedBy.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("addoper"))
            txtViewAddedDate.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("adddate"))
            txtViewEditedBy.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("editoper"))
            txtViewEditedDate.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("editdate"))
            txtViewIsTIMSSVendor.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("IsTimssVendor"))
            txtViewIsAdministrator.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("IsAdminVendor"))
            txtViewEmailAddress.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("EmailAddress"))

            ' Moves from the list (0) to the read-only view (1); btnViewOk steps back by one.
            Me.MultiView1.ActiveViewIndex += 1
        End If

        If (e.CommandName = "Email") Then

            ' The text box only holds the address so it can be URL-encoded into the query string
            ' below.
            txtViewEmailAddress.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nRowIndex).Item("EmailAddress"))

            ' Passing True ends the response, so no handler code after this line runs for an Email
            ' command.
            Response.Redirect("Admin_SSO_IMS.aspx?s=2" & "&email" & "&EmailAddress=" & Server.UrlEncode(txtViewEmailAddress.Text), True)

        End If

        ' Code the various commands you will allow for row operations
        If (e.CommandName = "EditRec") Then
            ' Opens the same edit screen as the RowEditing event and the Edit toolbar button.
            Me.LoadRecordForEdit(nRowIndex)
        End If

        ' The Delete and Edit toolbar buttons act on this selected index and refuse to run while
        ' it is below zero.
        If (e.CommandName = "SelectRec") Then
            ' Enable the Submit Row Button
            grdVendorList.SelectedIndex = nRowIndex
        End If

    End Sub

    Private Sub btnViewOk_Click(sender As Object, e As EventArgs) Handles btnViewOk.Click
        ' Returns from the read-only view to the list.
        Me.MultiView1.ActiveViewIndex -= 1

    End Sub

    ''' <summary>
    ''' Builds a javascript: URL that calls the client function popupCal with the target box's
    ''' client id, the current culture's short date pattern, the month names joined by commas and
    ''' three-letter day names joined by commas.
    ''' </summary>
    Public Shared Function InvokePopupCal(Field As System.Web.UI.WebControls.TextBox) As String

        Dim jsString As String

        Dim week As String
        Dim month As String
        Dim months As String = ""
        Dim weeks As String = ""
        Dim strFormat As String
        Dim Delims As Char() = {","c, " "c}

        For Each month In System.Globalization.DateTimeFormatInfo.CurrentInfo.MonthNames
            months = months + month + ","
        Next
        ' MonthNames has 13 entries, the last one empty, so the loop ends with ",,"; TrimEnd
        ' removes trailing commas and spaces, leaving "...,December".
        months = months.TrimEnd(Delims)

        For Each week In System.Globalization.DateTimeFormatInfo.CurrentInfo.DayNames
            ' Each day name must have at least three characters, or Substring throws.
            weeks = weeks + week.Substring(0, 3) + ","
        Next

        weeks = weeks.TrimEnd(Delims)
        strFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern

        ' Arguments reach popupCal in this order: calendar name, field id, date format, months,
        ' weeks.
        jsString = "javascript:popupCal('Cal','" + Field.ClientID + "','" + strFormat + "','" + months + "','" + weeks + "');"
        Return jsString

    End Function

    ''' <summary>
    ''' Calendar1 serves both license dates, and its Caption records which box a pick goes to.
    ''' Clicking the start button while the calendar is open for the start date closes it; otherwise
    ''' it opens, or switches, to the start date.
    ''' </summary>
    Private Sub btnStartDate_Click(sender As Object, e As EventArgs) Handles btnStartDate.Click
        If (Calendar1.Caption = "License Start Date") And Calendar1.Visible = True Then
            Calendar1.Visible = False
            Exit Sub
        End If

        Calendar1.Visible = True
        Calendar1.Caption = "License Start Date"
        If Me.txtEditStartDate.Text <> "" Then
            ' Convert.ToDateTime parses with the current culture, so text it cannot read throws;
            ' an empty box preselects today.
            Calendar1.SelectedDate = Convert.ToDateTime(txtEditStartDate.Text)
        Else
            Calendar1.SelectedDate = DateTime.Now
        End If

    End Sub

    ''' <summary>
    ''' Same open, switch or close toggle as btnStartDate_Click, keyed on the end-date caption.
    ''' </summary>
    Private Sub btnEndDate_Click(sender As Object, e As EventArgs) Handles btnEndDate.Click
        If (Calendar1.Caption = "License End Date") And Calendar1.Visible = True Then
            Calendar1.Visible = False
            Exit Sub
        End If

        Calendar1.Visible = True
        Calendar1.Caption = "License End Date"

        If Me.txtEditEndDate.Text <> "" Then
            Calendar1.SelectedDate = Convert.ToDateTime(txtEditEndDate.Text)
        Else
            Calendar1.SelectedDate = DateTime.Now
        End If

    End Sub

    Private Sub grdVendorList_RowEditing(sender As Object, e As GridViewEditEventArgs) Handles grdVendorList.RowEditing
        ' NewEditIndex is the grid row index, which LoadRecordForEdit also uses as the row in
        ' table 2.
        Me.LoadRecordForEdit(e.NewEditIndex)
    End Sub

    Private Sub btnVendorCancel_Click(sender As Object, e As EventArgs) Handles btnVendorCancel.Click
        ' Both the new and edit paths step forward by two, so subtracting two always returns to
        ' the list.
        Me.MultiView1.ActiveViewIndex -= 2
    End Sub

    Private Sub btnVendorSave_Click(sender As Object, e As EventArgs) Handles btnVendorSave.Click

        ' Only btnImgNew makes txtName visible, and LoadRecordForEdit hides it, so this check
        ' chooses create or update.
        If Me.txtName.Visible = True And Me.txtIdentifier.Visible = True Then
            Me.CreateVendor()
        Else

            Me.UpdateVendorInfo()

            ' Grants are written only when a list-box move has set txtEdited; the flag is cleared
            ' only after UpdateWebServiceGrants returns True.
            If txtEdited.Text = "True" Then
                If Me.UpdateWebServiceGrants Then
                    txtEdited.Text = "False"
                End If
            End If


        End If

        ' Rebinds with the current filter so the saved values show before returning to the list.
        Me.PopulateGridView(Me.BuildWhereClause(Me.txtSearchVendor.Text, Me.cboUserName.Text, Me.cboVendorName.Text))
        Me.MultiView1.ActiveViewIndex -= 2

    End Sub

    ''' <summary>
    ''' Reads the key and audit columns from the table 2 row stored in txtEditIndex by
    ''' LoadRecordForEdit, and takes the editable values from the edit controls. The dataset is
    ''' rebuilt each request, so the index must still point to the same vendor; a filter or data
    ''' change between opening and saving would select a different row.
    ''' </summary>
    Public Function UpdateVendorInfo() As Boolean
        ''1. Declare local variables
        Dim nID As Integer
        Dim nIdentifier As Integer
        Dim nConcurrencyId As Integer
        Dim sAddRecDate As String
        Dim sAddRecOper As String

        Dim blnIsTIMSSVendor As Boolean
        Dim sEditOper As String = ""


        ''2. Set all local variables
        ''These variables are set to the values in the dataset and then passed on to the update statement
        nID = Convert.ToInt32(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("ID"))
        nIdentifier = Convert.ToInt32(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("Identifier"))
        sAddRecOper = Convert.ToString(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("AddOper"))

        ' A null AddDate is replaced by the current time so the Convert.ToDateTime call below has
        ' a value; both sides go through a current-culture string.
        If (Convert.IsDBNull(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("AddDate"))) Then
            sAddRecDate = Convert.ToString(DateTime.Now)
        Else
            sAddRecDate = Convert.ToString(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("AddDate"))
        End If


        ' A null ConcurrencyId is sent as 0.
        If (Convert.IsDBNull(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("ConcurrencyId"))) Then
            nConcurrencyId = 0
        Else
            nConcurrencyId = Convert.ToInt32(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("ConcurrencyId"))
        End If

        ' The stored IsTIMSSVendor value is sent back unchanged because the edit screen has no
        ' control for it. The name sent below is lblEditName, so a vendor's name cannot be changed
        ' here.
        blnIsTIMSSVendor = Convert.ToBoolean(oVendorListDataSet.Tables(2).Rows(Convert.ToInt32(txtEditIndex.Text))("IsTIMSSVendor"))

        ''3. Perform functions. If fail is encountered throw an error and stop 
        If oSSODataAccess.UpdateVendorInfo(nID, nIdentifier,
                                           lblEditName.Text,
                                           txtEditUserName.Text,
                                           txtEditPassword.Text,
                                           txtEditBlock.Text,
                                           txtEditLicenseKey.Text,
                                           txtEditStartDate.Text,
                                           txtEditEndDate.Text,
                                           txtEditLoginRedirectURL.Text,
                                           txtEditKillSessionURL.Text,
                                           chkEnableKillSessionURL.Checked,
                                           sAddRecOper, Convert.ToDateTime(sAddRecDate), sEditOper, nConcurrencyId,
                                           blnIsTIMSSVendor,
                                           chkIsAdministrator.Checked,
                                           txtEditEmailAddress.Text,
                                           "", "Y"
                                          ) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a new vendor from the edit controls plus txtName and txtIdentifier, with User as
    ''' operator, the current time as add date, ConcurrencyId 0 and IsTIMSSVendor False.
    ''' </summary>
    Public Function CreateVendor() As Boolean
        ''1. Declare local variables
        Dim nID As Int16
        Dim nIdentifier As Integer
        Dim nConcurrencyId As Integer
        Dim sAddRecDate As String

        Dim blnIsTIMSSVendor As Boolean
        Dim sEditOper As String = ""

        ''2. Set all local variables
        nIdentifier = Convert.ToInt32(txtIdentifier.Text)
        sAddRecDate = Convert.ToString(DateTime.Now)
        nConcurrencyId = 0

        blnIsTIMSSVendor = False

        ''3. Perform functions. If fail is encountered throw an error and stop 
        If oSSODataAccess.CreateVendor(txtName.Text, nIdentifier,
                                       txtEditUserName.Text,
                                       txtEditPassword.Text,
                                       txtEditBlock.Text,
                                       txtEditLicenseKey.Text,
                                       txtEditStartDate.Text,
                                       txtEditEndDate.Text,
                                       txtEditLoginRedirectURL.Text,
                                       txtEditKillSessionURL.Text,
                                       chkEnableKillSessionURL.Checked,
                                       Me.User, DateTime.Now, sEditOper, nConcurrencyId,
                                       blnIsTIMSSVendor,
                                       chkIsAdministrator.Checked,
                                       txtEditEmailAddress.Text,
                                       nID
                                      ) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Clears both list boxes, fetches the web services for the vendor whose id is in txtId, then
    ''' fills the available and granted lists from two Select filters, each sorted by Name. Example:
    ''' a row with VendorId 7 and GrantAccess 0 goes to the available list.
    ''' </summary>
    Private Sub LoadVendorSerives()

        If lstAvailableServices.Items.Count > 0 Then
            lstAvailableServices.Items.Clear()
        End If

        If lstGrantWebServices.Items.Count > 0 Then
            lstGrantWebServices.Items.Clear()
        End If

        ' Convert.ToInt16 throws an OverflowException for an id outside the Int16 range.
        Dim nVendorid As Integer = Convert.ToInt16(txtId.Text)
        Dim drApps As DataRow
        Dim drWebServices As DataRow

        _arrWebServices = oSSODataAccess.GetAvailableWS(nVendorid)
        Dim arrSelect As DataRow() = _arrWebServices.Select("VendorId is NULL or GrantAccess=0 or GrantAccess is NULL", "Name")

        For Each drApps In arrSelect
            ' Each item's Value is the service Id; UpdateWebServiceGrants parses it back to an
            ' Integer.
            lstAvailableServices.Items.Add(New ListItem(drApps.Item("Name").ToString, drApps.Item("Id").ToString))
        Next

        ' To populate items have access to
        Dim arrSelectRow As DataRow() = _arrWebServices.Select("VendorId is not NULL and GrantAccess=1", "Name")

        For Each drWebServices In arrSelectRow
            lstGrantWebServices.Items.Add(New ListItem(drWebServices.Item("Name").ToString, drWebServices.Item("Id").ToString))
        Next

    End Sub

    Private Sub Calendar1_SelectionChanged(ByVal sender As Object,
        ByVal e As EventArgs) _
        Handles Calendar1.SelectionChanged

        ' The caption set by btnStartDate_Click or btnEndDate_Click decides which box gets the
        ' date; the date is written as a current-culture string and parsed back when a date button
        ' is clicked again.
        If (Calendar1.Caption = "License Start Date") Then
            txtEditStartDate.Text = Convert.ToString(Calendar1.SelectedDate)
            Calendar1.Visible = False
        End If

        If (Calendar1.Caption = "License End Date") Then
            txtEditEndDate.Text = Convert.ToString(Calendar1.SelectedDate)
            Calendar1.Visible = False
        End If

    End Sub

    Private Sub btnNewPassword_Click(sender As Object, e As EventArgs) Handles btnNewPassword.Click

        ''GenPwdBlock
        If (rbBitEncrypt.Items(0).Selected) Then
            ' The length comes from the first radio item's Value when it is selected, and from the
            ' second item's in every other case. Example: a Value of 16 gives 32 hex characters.
            Me.txtEditPassword.Text = EncryptPwdBlock(Convert.ToInt16(rbBitEncrypt.Items(0).Value), "Password")
        Else
            Me.txtEditPassword.Text = EncryptPwdBlock(Convert.ToInt16(rbBitEncrypt.Items(1).Value), "Password")
        End If

    End Sub

    Private Sub btnNewBlock_Click(sender As Object, e As EventArgs) Handles btnNewBlock.Click

        ''GenPwdBlock
        If (rbBitEncrypt.Items(0).Selected) Then
            ' Same length choice as btnNewPassword_Click.
            Me.txtEditBlock.Text = EncryptPwdBlock(Convert.ToInt16(rbBitEncrypt.Items(0).Value), "Block")
        Else
            Me.txtEditBlock.Text = EncryptPwdBlock(Convert.ToInt16(rbBitEncrypt.Items(1).Value), "Block")
        End If

    End Sub

    ''' <summary>
    ''' Both cases do the same work: nLength random characters, each turned into its character code
    ''' as one byte, then written as uppercase hex of length 2 × nLength. Example: bytes 10 and 171
    ''' give "0AAB". Any other command name returns "".
    ''' </summary>
    Public Function EncryptPwdBlock(nLength As Integer, sCommandName As String) As String
        Dim sFinalString As String = ""

        ''1. Declare local variable

        ''2. Set all local variables
        Select Case sCommandName
            Case "Password"
                Dim sPWDString As String = RandomStringGenerator(nLength)
                Dim Adata As String
                Dim bData() As Byte = New Byte(nLength - 1) {}

                For i As Integer = 0 To nLength - 1
                    Adata = sPWDString.Substring(i, 1)
                    ' Convert.ToByte throws if Asc returns a value outside 0 to 255.
                    bData(i) = Convert.ToByte(Asc(Adata))
                Next
                sFinalString = ToHexaDecimal(bData).ToUpper
            Case "Block"
                Dim bData() As Byte = New Byte(nLength - 1) {}
                Dim sPWDString As String = RandomStringGenerator(nLength)
                Dim Adata As String

                ''3. Perform functions. If fail is encountered throw an error and stop 
                For i As Integer = 0 To nLength - 1
                    Adata = sPWDString.Substring(i, 1)
                    bData(i) = Convert.ToByte(Asc(Adata))
                Next
                sFinalString = ToHexaDecimal(bData).ToUpper
        End Select

        Return sFinalString

    End Function

    ''' <summary>
    ''' Draws one byte at a time from the cryptographic generator, draws again while it is 0, and
    ''' appends Chr of it, so each character comes from a value 1 to 255. A length of 0 returns "".
    ''' </summary>
    Private Function RandomStringGenerator(intLen As Integer) As String
        ''1. Declare local variables
        Dim aRandom As New System.Security.Cryptography.RNGCryptoServiceProvider()
        Dim bRandom(0) As Byte
        Dim sb As String = String.Empty
        Dim intLoopCounter As Integer

        ''2. Set all local variables

        ''3. Perform functions. If fail is encountered throw an error and stop 
        For intLoopCounter = 0 To intLen - 1
            ''Chr to add a random character (1 to 255) to sb string
            Do
                aRandom.GetBytes(bRandom)
            Loop While bRandom(0) = 0
            ' Chr maps the value through the current ANSI code page, and Asc in EncryptPwdBlock
            ' reads it back through the same code page.
            sb = sb + Chr(bRandom(0)).ToString()

        Next intLoopCounter

        ''4. Return the values if function 

        Return sb

    End Function

    ''' <summary>
    ''' Writes each byte as two lowercase hex digits; Nothing gives "", and callers uppercase the
    ''' result.
    ''' </summary>
    Private Shared Function ToHexaDecimal(bytes() As Byte) As String
        ''1. Declare local variables

        Dim sb As StringBuilder
        Dim len As Integer
        Dim i As Integer

        ''2. Set all local variables
        If (bytes Is Nothing) Then

            Return ""

        End If

        sb = New StringBuilder()
        len = bytes.Length

        ''3. Perform functions. If fail is encountered throw an error and stop 

        For i = 0 To len - 1

            ' "{0,2:x}" pads to width 2 with a space, which becomes a zero: 5 gives " 5" and then
            ' "05", while 171 gives "ab".
            sb.Append(String.Format("{0,2:x}", bytes(i)).Replace(" ", "0"))

        Next

        ''4. Return the values if function 
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Moves every available item to the granted list, marks the page as edited and sorts the
    ''' granted list by text.
    ''' </summary>
    Private Sub ImgBtnSelAll_Click(sender As Object, e As EventArgs) Handles ImgBtnSelAll.Click

        For Each item As ListItem In lstAvailableServices.Items
            lstGrantWebServices.Items.Add(item)
        Next

        lstAvailableServices.Items.Clear()
        lstAvailableServices.ClearSelection()
        lstGrantWebServices.ClearSelection()
        Me.txtEdited.Text = "True"

        Me.Sort(Me.lstGrantWebServices)

    End Sub

    ''' <summary>
    ''' Items are first copied to an ArrayList because removing from a ListItemCollection while
    ''' iterating it would throw. Only selected items move, and they are added at the end of the
    ''' granted list without sorting.
    ''' </summary>
    Private Sub ImgBtnSel_Click(sender As Object, e As EventArgs) Handles ImgBtnSel.Click

        Dim arrMoveItems As ArrayList = New ArrayList

        For Each item As ListItem In lstAvailableServices.Items
            arrMoveItems.Add(item)
        Next

        For Each item As ListItem In arrMoveItems
            If item.Selected Then
                lstAvailableServices.Items.Remove(item)
                lstGrantWebServices.Items.Add(item)
                lstGrantWebServices.DataValueField = lstAvailableServices.DataValueField
            End If
        Next

        lstAvailableServices.ClearSelection()
        lstGrantWebServices.ClearSelection()
        Me.txtEdited.Text = "True"

    End Sub

    ''' <summary>
    ''' Mirror of ImgBtnSel_Click: selected granted items go back to the available list, unsorted,
    ''' and the edited flag is set.
    ''' </summary>
    Private Sub ImgBtnDeSel_Click(sender As Object, e As EventArgs) Handles ImgBtnDeSel.Click

        Dim arrMoveItems As ArrayList = New ArrayList

        For Each item As ListItem In lstGrantWebServices.Items
            arrMoveItems.Add(item)
        Next

        For Each item As ListItem In arrMoveItems
            If item.Selected Then

                lstGrantWebServices.Items.Remove(item)
                lstAvailableServices.Items.Add(item)
                lstAvailableServices.DataValueField = lstAvailableServices.DataValueField

            End If
        Next

        lstAvailableServices.ClearSelection()
        lstGrantWebServices.ClearSelection()
        Me.txtEdited.Text = "True"

    End Sub

    ''' <summary>
    ''' Moves every granted item back to the available list, then clears the granted list and sorts
    ''' the available one. Failures while clearing or sorting surface as a new Exception with a
    ''' fixed message.
    ''' </summary>
    Private Sub ImgBtnDeSelAll_Click(sender As Object, e As EventArgs) Handles ImgBtnDeSelAll.Click

        Dim item As ListItem

        For Each item In lstGrantWebServices.Items
            lstAvailableServices.Items.Add(item)
        Next

        Try
            lstGrantWebServices.Items.Clear()
            lstAvailableServices.ClearSelection()
            lstGrantWebServices.ClearSelection()
            Me.txtEdited.Text = "True"
            Me.Sort(Me.lstAvailableServices)
        Catch ex As Exception
            Throw New Exception("Error Removing all items")
        Finally
            item = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Copies the items out, sorts them with ListItemComparer, then clears the box and adds the
    ''' same ListItem objects back, so values and text are kept.
    ''' </summary>
    Private Sub Sort(ctlListBox As ListBox)
        Dim _itemList As ArrayList = New ArrayList

        For Each item As ListItem In ctlListBox.Items
            _itemList.Add(item)
        Next

        _itemList.Sort(New ListItemComparer)

        ctlListBox.Items.Clear()

        For Each item As ListItem In _itemList
            ctlListBox.Items.Add(item)
        Next

    End Sub

    ''' <summary>
    ''' Orders ListItems by Text only, ignoring case under the current culture; arguments that are
    ''' not ListItems make CType throw.
    ''' </summary>
    Public Class ListItemComparer
        Implements IComparer

        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

            Dim liFirst As ListItem
            Dim liSecond As ListItem

            liFirst = CType(x, ListItem)
            liSecond = CType(y, ListItem)

            Dim oComparer As New CaseInsensitiveComparer()
            Return oComparer.Compare(liFirst.Text, liSecond.Text)

        End Function

    End Class

    ''' <summary>
    ''' Writes the whole state of both list boxes: a grant for every granted item and a deny for
    ''' every available item, including ones that did not move. Returns True only when every call
    ''' completes; an ApplicationException is rethrown with the original text, and other exceptions
    ''' pass through unchanged.
    ''' </summary>
    Public Function UpdateWebServiceGrants() As Boolean

        Dim bUpdated As Boolean = False
        ' Convert.ToInt16 limits the vendor id to the Int16 range.
        Dim _nVendorId As Integer = Convert.ToInt16(txtId.Text)

        Try
            For Each item As ListItem In lstGrantWebServices.Items
                oSSODataAccess.WebServiceSecurityGrantAccess(_nVendorId, CType(item.Value, Integer), User)
            Next

            For Each item As ListItem In lstAvailableServices.Items
                oSSODataAccess.WebServiceSecurityDenyAccess(_nVendorId, CType(item.Value, Integer), User)
            Next

            bUpdated = True

        Catch appEx As ApplicationException
            Throw New ApplicationException(appEx.ToString)
        End Try

        Return bUpdated

    End Function

    Private Sub btnImgNew_Click(sender As Object, e As EventArgs) Handles btnImgNew.Click
        ' A new vendor has no stored web-service rows yet, so the panel is hidden, and visible
        ' name and identifier boxes tell btnVendorSave_Click to create.
        Me.pnlWebService.Visible = False
        Me.ResetControls(View3)
        Me.txtName.Visible = True
        Me.txtIdentifier.Visible = True

        Me.lblVendorTitle.Text = "Add New Vendor"

        ''Generate the Next ID if needed using global fn
        Me.txtId.Text = Convert.ToString(Me.oSSODataAccess.GetNextId("select max(Id) from vendor"))

        ''Generate the Next Identifier if needed using global fn
        Me.txtIdentifier.Text = Convert.ToString(Me.oSSODataAccess.GetNextId("select max(Identifier) from vendor"))

        ' Moves from the list to the edit screen, the same step LoadRecordForEdit uses.
        Me.MultiView1.ActiveViewIndex += 2
    End Sub

    ''' <summary>
    ''' Clears text boxes and unchecks check boxes among the direct children of the given control.
    ''' The loop runs down to index 1, so the child at index 0 is not reset, and controls nested
    ''' deeper are not reached.
    ''' </summary>
    Private Sub ResetControls(oParentControl As Control)
        Dim nIndex As Integer
        Dim oCtl As Control
        For nIndex = oParentControl.Controls.Count - 1 To 1 Step -1
            If TypeOf oParentControl.Controls(nIndex) Is TextBox Then
                oCtl = oParentControl.Controls(nIndex)
                With CType(oCtl, TextBox)
                    .Text = ""
                End With
            End If
            If (TypeOf oParentControl.Controls(nIndex) Is CheckBox) Then
                oCtl = oParentControl.Controls(nIndex)
                With CType(oCtl, CheckBox)
                    .Checked = False
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Requires a selected row, takes its Id from table 2, and refuses with an alert while any
    ''' VendorWebServiceSecurity row refers to that vendor. Otherwise it deletes, rebinds the grid
    ''' and clears the selection.
    ''' </summary>
    Private Sub btnImgDelete_Click(sender As Object, e As EventArgs) Handles btnImgDelete.Click

        Dim nVendorId As Int16
        Dim sAlert As String = "<script>alert('Please Select a row');</Script>"
        Dim sCustomAlert As String = "<script>alert('Cannot Delete Vendor. A record you were attempting to delete is referenced by other records. Please see your database administrator for more information.');</Script>"

        ''Check if a row has been selected
        If grdVendorList.SelectedIndex < 0 Then
            ' Both alerts use the same script key, so only one of them can be registered per
            ' request.
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sAlert)
            Exit Sub
        End If

        ' Convert.ToInt16 throws for an Id outside the Int16 range.
        nVendorId = Convert.ToInt16(oVendorListDataSet.Tables(2).Rows(grdVendorList.SelectedIndex)("Id"))

        ''IMPORTANT NOTE - CASCADE DELETE MUST BE SET ON PARENT-CHILD RELATIONSHIPS UNDER SQL
        ''Check if child record is referenced
        If oSSODataAccess.IschildRecordExist("Select Count(*) from VendorWebServiceSecurity Where vendorid = " & nVendorId.ToString) Then
            ''Throw and error message that you can't delete this
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sCustomAlert)

            Exit Sub
            
        End If

        ''Delete the record
        oSSODataAccess.DeletevendorRecord(nVendorId)
        Me.PopulateGridView(Me.BuildWhereClause(Me.txtSearchVendor.Text, Me.cboUserName.Text, Me.cboVendorName.Text))
        ' Clearing the selection makes Edit and Delete ask for a fresh row choice after the
        ' rebind.
        grdVendorList.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Same selection check as btnImgDelete_Click, then opens the edit screen for that row.
    ''' </summary>
    Private Sub btnImgEdit_Click(sender As Object, e As EventArgs) Handles btnImgEdit.Click
        Dim sAlert As String = "<script>alert('Please Select a row');</Script>"

        ''Check if a row has been selected
        If grdVendorList.SelectedIndex < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sAlert)
            Exit Sub
        End If

        Me.LoadRecordForEdit(grdVendorList.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Copies one vendor into the edit screen and loads its web services. The index is kept in
    ''' txtEditIndex so UpdateVendorInfo can find the same row on the save postback.
    ''' </summary>
    Public Sub LoadRecordForEdit(nNewEditIndex As Integer)

        Me.txtEditIndex.Text = Convert.ToString(nNewEditIndex)
        Me.txtId.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("Id"))
        ' Name and user name come from grid cells 5 and 6, so they depend on the grid's column
        ' order rather than on the dataset.
        Me.lblEditName.Text = grdVendorList.Rows(nNewEditIndex).Cells(5).Text
        txtName.Text = lblEditName.Text
        txtIdentifier.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("Identifier"))
        Me.lblVendorTitle.Text = "Edit Vendor - " & lblEditName.Text

        Me.txtEditUserName.Text = grdVendorList.Rows(nNewEditIndex).Cells(6).Text
        Me.txtEditPassword.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("Password"))
        Me.txtEditBlock.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("Block"))
        Me.txtEditStartDate.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("LicenseStartDate"))
        txtEditEndDate.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("LicenseEndDate"))
        txtEditLicenseKey.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("LicenseKey"))
        txtEditLoginRedirectURL.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("LoginRedirectURL"))
        txtEditKillSessionURL.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("KillSessionUrl"))

        ' Convert.ToBoolean throws on DBNull, so EnableKillSessionUrl and IsAdminVendor must be
        ' non-null for a row to open.
        If Convert.ToBoolean(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("EnableKillSessionUrl")) = False Then
            chkEnableKillSessionURL.Checked = False
        Else
            chkEnableKillSessionURL.Checked = True
        End If

        If Convert.ToBoolean(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("IsAdminVendor")) = True Then
            chkIsAdministrator.Checked = True
        Else
            chkIsAdministrator.Checked = False
        End If

        txtEditEmailAddress.Text = Convert.ToString(oVendorListDataSet.Tables(2).Rows(nNewEditIndex)("EmailAddress"))

        Me.pnlWebService.Visible = True    ' Show The Web Services

        ''Run this if you add the vendor from the getvendor by email function
        Me.txtName.Visible = False
        ' The identifier is shown but disabled, and txtName is hidden, which makes
        ' btnVendorSave_Click choose update.
        Me.txtIdentifier.Enabled = True
        Me.txtIdentifier.Visible = True
        Me.txtIdentifier.Enabled = False

        ''Load vendor services
        Me.LoadVendorSerives()

        Me.MultiView1.ActiveViewIndex += 2
    End Sub

    ''' <summary>
    ''' Renders the given GridView into a new HtmlForm, which a GridView needs around it to render,
    ''' and sends the HTML as a VendorList.xls attachment. Columns 0 to 2 of grdVendorList are
    ''' hidden first so they are left out. Response.End stops the request, so the normal page output
    ''' is not sent.
    ''' </summary>
    Public Sub ExportToExcel(VendorList As GridView)

        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=VendorList.xls")
        Response.Charset = String.Empty
        grdVendorList.EnableViewState = False

        grdVendorList.Columns(0).Visible = False
        grdVendorList.Columns(1).Visible = False
        grdVendorList.Columns(2).Visible = False

        Response.ContentType = "application/vnd.xls"
        Dim stringWrite As New StringWriter()
        Dim htmlWrite As New HtmlTextWriter(stringWrite)
        Dim frm = New HtmlForm
        Controls.Add(frm)

        frm.Controls.Add(VendorList)
        frm.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        Response.End()

    End Sub

    Private Sub btnImgExport_Click(sender As Object, e As EventArgs) Handles btnImgExport.Click
        ' Exports the grid as bound for this request, that is, with the current filter.
        Me.ExportToExcel(Me.grdVendorList)
    End Sub


End Class
