Imports System
Imports System.Configuration
Imports TIMSSSSO.Business
Imports System.Text
Imports System.Web
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI


''' <summary>
''' Lets an operator search customer accounts and manage the roles each one holds. Page_Load sets up
''' the search view and role filter, and btnGo_Click checks the filters, checks the match count with
''' GetCount, then binds the rows built by BuildSQL. Picking a grid row switches RoleMultiView to
''' its second view. There, GetRoleCustomerList and GetAvailableRoles show assigned and unassigned
''' roles for the vendor customer id held in txtCustomerId. The assign, delete and checkbox handlers
''' write through the shared oSSODataAccess, and errors reach the user as browser alerts or a
''' RadToolTip popup.
''' </summary>
Public MustInherit Class CusRoleManagement
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Created in Page_Load before any handler runs, so every event handler and query helper in
    ''' this control uses this one instance for the request.
    ''' </summary>
    Dim oSSODataAccess As SSODataAccess
    ''' <summary>
    ''' Stays empty when the session has no "username"; it is passed as the acting user to every add
    ''' and update call.
    ''' </summary>
    Private sUserName As String = String.Empty
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Kept in ViewState so the value survives postbacks; reading it before it is set returns an
    ''' empty string.
    ''' </summary>
    Public Property GoBackURL() As String
        Get
            If ViewState("GoBackURL") Is Nothing Then
                Return ""
            End If
            Return CStr(ViewState("GoBackURL"))
        End Get
        Set(value As String)
            ViewState("GoBackURL") = value
        End Set
    End Property
    
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If oSSODataAccess Is Nothing Then
                oSSODataAccess = New SSODataAccess
            End If
            ' Only overwrites the empty default when a session value exists.
            If Session("username") IsNot Nothing Then
                sUserName = CStr(Session("username"))
            End If
            ' Setup runs on the first request only; on postbacks the grids, combo items and page
            ' sizes come back from view state.
            If Not IsPostBack Then
                RoleMultiView.ActiveViewIndex = 0
                ' AppSettings returns Nothing for a missing key, so ToString throws here if
                ' "TIMSSSearchCount" is not configured.
                Dim sPageSize = ConfigurationManager.AppSettings("TIMSSSearchCount").ToString()
                ' The checkbox text is spliced into the SELECT by BuildSQL, so with a setting of
                ' 50 the query reads "select Distinct Top 50 ...".
                chkTOPn.Text = "Top " + sPageSize
                grdSSOSearchList.PageSize = Convert.ToInt32(sPageSize)
                grdTIMSSSearchList.PageSize = Convert.ToInt32(sPageSize)
                PopulateRoleList()
                HideShowControls()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RoleMultiView.ActiveViewIndex = 0

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside one quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlEscape(ByVal sValue As String) As String
        Return Replace(sValue, "'", "''")
    End Function

    ''' <summary>
    ''' Filters on txtCustomerId.Text, matched against vc.vendorcustomerid, and keeps only links to
    ''' vendors flagged IsTIMSSVendor = 1.
    ''' </summary>
    Public Function GetRoleCustomerList(ByVal sCustomerId As String) As Boolean
        Dim sQuery As String
        Dim ds As DataSet
        ' Null ManualOverride and Disabled values come back as 0, so the grid's checkbox columns
        ' always receive a value.
        sQuery = "Select r.RoleId as RoleId, r.RoleDescription as RoleDescription, c.searchname as SearchName, case when c.ManualOverride is null then 0 Else c.ManualOverride end as ManualOverride, case when c.Disabled is null then 0 Else c.Disabled end as Disabled from IMSRole r, IMSRoleCustomer c, vendor v, vendorcustomer vc " _
            + "Where r.RoleId = c.RoleId and c.customerid = vc.customerid and vc.vendorid = v.id and v.IsTIMSSVendor = 1 and vc.vendorcustomerid = '" + SqlEscape(txtCustomerId.Text) + "'"

        ds = oSSODataAccess.GetList(sQuery)

        grdCusRole.DataSource = ds.Tables(0)
        grdCusRole.DataBind()
        Return True
    End Function

    Public Function GetAvailableRoles(ByVal sCustomerId As String) As Boolean
        Dim sQuery As String
        Dim ds As DataSet
        Dim bSuccess As Boolean

        ' Lists roles that have no IMSRoleCustomer row for this vendor customer id; the text
        ' column is composed as "RoleId - RoleDescription".
        sQuery = " Select  RoleId, RoleId + ' - ' + RoleDescription as RoleDescription from IMSRole where RoleId not in (select distinct c.Roleid from IMSRoleCustomer c, vendorcustomer vc, IMSRole where c.customerid = vc.customerid and vc.vendorcustomerid = '" + SqlEscape(txtCustomerId.Text) + "') "
        ds = oSSODataAccess.GetList(sQuery)

        cboAvailableRoles.DataSource = ds.Tables(0).DefaultView
        cboAvailableRoles.DataBind()
        ' The blank first item is what btnAssign_Click treats as "no role chosen".
        cboAvailableRoles.Items.Insert(0, " ")

        Return bSuccess
    End Function

    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click

        Dim sInformationMessage As String
        Dim bSuccess As Boolean
        ' Catches both an empty selection and the " " placeholder inserted by GetAvailableRoles.
        If cboAvailableRoles.SelectedValue = "" Or cboAvailableRoles.SelectedValue = " " Then
            sInformationMessage = "<script>alert('Following Fields are required:" + "\n- " + lblAvailableRole.Text + "');</Script>"
            ' Scripts registered with the same type and key are emitted once per request, so only
            ' the first "Information" alert in a request is shown.
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
            Exit Sub
        End If
        Try

            ' GetCustomerId turns the vendor customer id in txtCustomerId into the customer id
            ' that the role link is stored under.
            bSuccess = oSSODataAccess.AddCustomerRole(cboAvailableRoles.SelectedItem.Value, oSSODataAccess.GetCustomerId(txtCustomerId.Text), lblSearchName.Text, False, sUserName)

            ' Reloading both lists moves the newly assigned role from the combo into the grid.
            If bSuccess Then
                GetRoleCustomerList(txtCustomerId.Text)
                GetAvailableRoles(txtCustomerId.Text)
            End If
        Catch ex As Exception
            sInformationMessage = "<script>alert('" + HttpUtility.JavaScriptStringEncode(ex.Message) + "');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
        End Try
    End Sub


    ''' <summary>
    ''' The clicked button's CommandArgument carries the RoleId of the row being removed.
    ''' </summary>
    Protected Sub DeleteCustomerRole(ByVal sender As Object, ByVal e As EventArgs)
        Dim sWhereStatement As String
        Dim sInformationMessage As String

        Response.Write(Server.HtmlEncode((DirectCast(sender, Button)).CommandArgument))

        ' The WHERE fragment is built here and handed whole to DeleteCustomerRole, pairing the
        ' role with the resolved customer id.
        sWhereStatement = " RoleID = '" + SqlEscape((DirectCast(sender, Button)).CommandArgument) + "' and CustomerId = '" + oSSODataAccess.GetCustomerId(txtCustomerId.Text) + "'"

        Try
            oSSODataAccess.DeleteCustomerRole(sWhereStatement)
            GetRoleCustomerList(txtCustomerId.Text)
            GetAvailableRoles(txtCustomerId.Text)
        Catch ex As Exception
            sInformationMessage = "<script>alert('" + HttpUtility.JavaScriptStringEncode(ex.ToString()) + "');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
        End Try

    End Sub

    ''' <summary>
    ''' The checkbox ToolTip carries the RoleId, and its Checked state is saved at once; the grid is
    ''' not rebound afterwards.
    ''' </summary>
    Protected Sub SetManualOverride(ByVal sender As Object, ByVal e As EventArgs)

        Response.Write("Checkbox:" + Server.HtmlEncode((DirectCast(sender, CheckBox)).ToolTip))
        Dim sInformationMessage As String
        Try
            oSSODataAccess.UpdateCusRoleOverRide((DirectCast(sender, CheckBox)).ToolTip, oSSODataAccess.GetCustomerId(txtCustomerId.Text), (DirectCast(sender, CheckBox)).Checked, sUserName)


        Catch ex As Exception
            sInformationMessage = "<script>alert('" + HttpUtility.JavaScriptStringEncode(ex.Message) + "');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Works like SetManualOverride but saves the Disabled flag for the RoleId held in the ToolTip.
    ''' </summary>
    Protected Sub SetDisabled(ByVal sender As Object, ByVal e As EventArgs)

        Response.Write("Checkbox:" + Server.HtmlEncode((DirectCast(sender, CheckBox)).ToolTip))
        Dim sInformationMessage As String
        Try
            oSSODataAccess.UpdateCusRoleDisabled((DirectCast(sender, CheckBox)).ToolTip, oSSODataAccess.GetCustomerId(txtCustomerId.Text), (DirectCast(sender, CheckBox)).Checked, sUserName)

        Catch ex As Exception
            sInformationMessage = "<script>alert('" + HttpUtility.JavaScriptStringEncode(ex.Message) + "');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
        End Try


    End Sub
    ''' <summary>
    ''' Puts the search UI in SSO mode by hiding the TIMSS grid, relabelling two filter fields and
    ''' showing the role and flag filters.
    ''' </summary>
    Public Sub HideShowControls()
        grdTIMSSSearchList.Visible = False
        lblUserName.Text = "UserName"
        lblCusPhoneEmail.Text = "Email"
        grdSSOSearchList.Visible = True
        chkManualOverride.Visible = True
        chkDisabled.Visible = True
        cboRoleId.Visible = True
        lblRoleId.Visible = True
    End Sub
    ''' <summary>
    ''' Order matters: RequiredFieldcheck rejects an all-empty filter, then GetCount stops oversized
    ''' searches before the full query runs.
    ''' </summary>
    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        Dim ds As DataSet

        Try
            ' Required field - at least one of them should have value
            If Not RequiredFieldcheck() Then
                Exit Sub
            End If
            'Verify Count
            If Not GetCount() Then
                Exit Sub
            End If

            ds = oSSODataAccess.GetList(BuildSQL())

            grdSSOSearchList.DataSource = ds.Tables(0)
            grdSSOSearchList.DataBind()
            ' An empty result still binds, which clears any earlier rows, and then shows the
            ' popup.
            If ds.Tables(0).Rows.Count <= 0 Then
                ShowPopupMessage("No Records Found")
            End If

        Catch ex As Exception
            ' The label in ShowPopupMessage renders its text as HTML, so the exception text is
            ' encoded first.
            ShowPopupMessage("Error: " & HttpUtility.HtmlEncode(ex.Message), False)
        End Try


    End Sub

    ''' <summary>
    ''' Builds a RadToolTip at run time and adds it to the control tree, so it appears only in the
    ''' response of the request that called this.
    ''' </summary>
    Public Sub ShowPopupMessage(ByVal message As String, Optional ByVal IsSuccess As Boolean = True)
        ' Create the ToolTip
        Dim radToolTip As New RadToolTip()
        Me.Controls.Add(radToolTip)
        With radToolTip

            'Tool Tip Property for popup window
            .Position = ToolTipPosition.Center
            .RelativeTo = ToolTipRelativeDisplay.BrowserWindow
            .Animation = ToolTipAnimation.Fade
            ' The hide delay is in milliseconds, so the popup lingers 2.5 seconds after the
            ' pointer leaves it.
            .HideDelay = 2500
            .Width = Unit.Pixel(170)
            .Height = Unit.Pixel(60)
            ' The leading breaks and spaces push the text down and right inside the fixed 170x60
            ' pixel box.
            message = "&nbsp;<br><br><br>&nbsp&nbsp;&nbsp;&nbsp;" & message

            ' Show the ToolTip
            .Show()
            .RenderInPageRoot = True
        End With

        ' Add the text
        Dim label As New Label()
        label.Text = message
        radToolTip.Controls.Add(label)
    End Sub

    ''' <summary>
    ''' Uses inner joins to IMSRoleCustomer, so only customers that already have at least one role
    ''' link can match.
    ''' </summary>
    Public Function BuildSQLOriginal(Optional ByVal sRecCount As String = "") As String

        Dim SQLquery As String
        SQLquery = ""
        ' The "COUNT" argument makes the query a row count, and ORDER BY is then left off.
        If sRecCount = "COUNT" Then
            SQLquery = "Select count(*) as COUNT from VendorCustomer VC, Customer C, IMSRoleCustomer IRC where VC.customerid = C.id  and VC.customerId = IRC.customerId"
        ElseIf chkTOPn.Checked Then
            SQLquery = "select Distinct " + chkTOPn.Text + " VC.VendorCustomerId, VC.customerId, C.userName, C.Email, IRC.SearchName from VendorCustomer VC, Customer C, IMSRoleCustomer IRC where VC.customerid = C.id  and VC.customerId = IRC.customerId"
        Else
            SQLquery = "select Distinct VC.VendorCustomerId, VC.customerId, C.userName, C.Email, IRC.SearchName from VendorCustomer VC, Customer C, IMSRoleCustomer IRC where VC.customerid = C.id  and VC.customerId = IRC.customerId"
        End If

        ' When both flags are checked a row must have both set; when only one is checked, only
        ' that flag is tested.
        If chkManualOverride.Checked And chkDisabled.Checked Then
            SQLquery = SQLquery + " and IRC.ManualOverride = 1 and IRC.Disabled = 1"

        ElseIf chkManualOverride.Checked Then
            SQLquery = SQLquery + " and IRC.ManualOverride = 1 "
        ElseIf chkDisabled.Checked Then
            SQLquery = SQLquery + " and IRC.Disabled = 1 "

        End If
        If Not String.IsNullOrEmpty(txtCusSearchName.Text) Then
            SQLquery = SQLquery + " and IRC.searchName like '%" + SqlEscape(txtCusSearchName.Text) + "%'"
        End If

        If Not String.IsNullOrEmpty(txtCusSearchId.Text) Then
            SQLquery = SQLquery + " and VC.VendorCustomerId like '%" + SqlEscape(txtCusSearchId.Text) + "%'"
        End If
        If Not String.IsNullOrEmpty(txtUserName.Text) Then
            SQLquery = SQLquery + " and C.userName like '%" + SqlEscape(txtUserName.Text) + "%'"
        End If


        If Not String.IsNullOrEmpty(txtCusPhoneEmail.Text) Then
            SQLquery = SQLquery + " and C.Email like '%" + SqlEscape(txtCusPhoneEmail.Text) + "%'"
        End If

        If Not String.IsNullOrEmpty(cboRoleId.SelectedValue) Then
            SQLquery = SQLquery + " and IRC.RoleId = '" + SqlEscape(cboRoleId.SelectedValue) + "'"
        End If
        If sRecCount <> "COUNT" Then
            SQLquery = SQLquery + " order by IRC.SearchName asc"

        End If

        BuildSQLOriginal = SQLquery

    End Function

    ''' <summary>
    ''' Runs the COUNT form of BuildSQL with the same filters. With a setting of 50 and 120 matches,
    ''' the search is refused unless the Top checkbox is ticked, which caps the rows instead.
    ''' </summary>
    Public Function GetCount() As Boolean
        Dim sPageSize = ConfigurationManager.AppSettings("TIMSSSearchCount").ToString()
        Dim message As String = "<script>alert('Search has fetched more then " + sPageSize + ". Please refine you filter.');</Script>"
        Dim ds As DataSet
        Dim iResult As Integer

        ds = oSSODataAccess.GetList(BuildSQL("COUNT"))
        ' With no DataSet the check passes and the full search goes ahead.
        If ds IsNot Nothing Then
            If Convert.ToInt32(ds.Tables(0).Rows(0).Item("COUNT")) > Convert.ToInt32(sPageSize) Then
                iResult = 1
            Else
                iResult = 0
            End If
        Else
            iResult = 0
        End If
        ' The Top checkbox overrides the limit because BuildSQL then adds "Top n" to the query.
        If iResult = 1 And Not chkTOPn.Checked Then
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", message)
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' At least one text filter, a role, or one of the two flag checkboxes must be set; the role
    ''' combo's blank first item has the value "".
    ''' </summary>
    Public Function RequiredFieldcheck() As Boolean
        Dim message As String
        If txtCusSearchId.Text = "" And txtUserName.Text = "" And txtCusSearchName.Text = "" And cboRoleId.SelectedValue = "" And txtCusPhoneEmail.Text = "" And Not chkManualOverride.Checked And Not chkDisabled.Checked Then
            message = "<script>alert('One of the following Fields should have value:" + "\n- " + lblCusSearchId.Text + "\n- " + lblUserName.Text + "\n- " + lblCusSearchName.Text + "\n- " + lblCusPhoneEmail.Text + "\n');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", message)
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Cell 4 becomes the search name and cell 1 the id; the role queries match txtCustomerId
    ''' against vc.vendorcustomerid, so cell 1 must hold the vendor customer id.
    ''' </summary>
    Private Sub grdSSOSearchList_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles grdSSOSearchList.SelectedIndexChanging


        lblSearchName.Text = grdSSOSearchList.Rows(e.NewSelectedIndex).Cells(4).Text
        txtCustomerId.Text = grdSSOSearchList.Rows(e.NewSelectedIndex).Cells(1).Text
        GetRoleCustomerList(txtCustomerId.Text)
        GetAvailableRoles(txtCustomerId.Text)
        RoleMultiView.ActiveViewIndex = 1
    End Sub
    Private Sub grdTIMSSSearchList_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles grdTIMSSSearchList.SelectedIndexChanging

        txtCustomerId.Text = grdTIMSSSearchList.Rows(e.NewSelectedIndex).Cells(1).Text
        lblSearchName.Text = grdTIMSSSearchList.Rows(e.NewSelectedIndex).Cells(2).Text

        ' When the check fails, the two fields are already filled but the view stays on the search
        ' page.
        If Not IsSSOAccountExist(grdTIMSSSearchList.Rows(e.NewSelectedIndex).Cells(1).Text) Then
            Exit Sub
        End If
        GetRoleCustomerList(txtCustomerId.Text)
        GetAvailableRoles(txtCustomerId.Text)
        RoleMultiView.ActiveViewIndex = 1

    End Sub
    Private Function IsSSOAccountExist(sVendorCustomerId As String) As Boolean
        Dim sQuery As String
        Dim sInformationMessage As String
        ' True only when the vendor customer id belongs to a vendor flagged IsTIMSSVendor = 1.
        sQuery = " Select VC.VendorCustomerId from VendorCustomer VC, Vendor V where VendorCustomerId = '" + SqlEscape(sVendorCustomerId) + "' and VC.VendorId = v.id and v.IsTIMSSVendor = 1"
        Try
            If Not oSSODataAccess.IsRecordExist(sQuery) Then
                sInformationMessage = "<script>alert('This Customer does not have SSO account. \nRole cannot be assigned.');</Script>"
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
                Return False
            End If
        Catch ex As Exception
            sInformationMessage = "<script>alert('" + HttpUtility.JavaScriptStringEncode(ex.ToString()) + "');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "Information", sInformationMessage)
            Return False
        End Try
        Return True

    End Function
    Public Sub PopulateRoleList()

        Dim ds As DataSet
        ' Only active roles are offered as a search filter.
        ds = oSSODataAccess.GetList("Select RoleId, RoleId +'-'+ RoleDescription as RoleDescription from IMSRole where IsActive = 1")


        cboRoleId.DataSource = ds.Tables(0).DefaultView
        cboRoleId.DataBind()
        'insert a blank item into drop down list
        cboRoleId.Items.Insert(0, "")

    End Sub

    ''' <summary>
    ''' Builds the search query over a derived table. The left join keeps customers with no role
    ''' link, whose role and flag columns are null, so a role or flag filter excludes them.
    ''' </summary>
    Public Function BuildSQL(Optional ByVal sRecCount As String = "") As String

        Dim SQLquery As String
        Dim sFromTable As String
        SQLquery = ""
        sFromTable = "(select IRC.RoleId, VC.VendorCustomerId, VC.customerId, C.userName, C.Email, IRC.SearchName, IRC.Disabled, IRC.Manualoverride  from VendorCustomer VC, Customer C left join IMSRoleCustomer IRC  on C.id = IRC.customerId where VC.customerid = C.id )"

        If sRecCount = "COUNT" Then
            ' The COUNT form opens a second parenthesis around the DISTINCT select, so duplicate
            ' rows are counted once; it is closed at the end of this function.
            SQLquery = "Select count(*) as COUNT from (select Distinct VendorCustomerId, customerId, userName, Email, SearchName from " + sFromTable + "IMSView where 1=1 "
        ElseIf chkTOPn.Checked Then
            ' The DISTINCT list leaves out RoleId and the flags, but SearchName comes from the
            ' role link, so one customer can still give several rows.
            SQLquery = "select Distinct " + chkTOPn.Text + " VendorCustomerId, customerId, userName, Email, SearchName from " + sFromTable + " IMSView  where 1=1 "
        Else
            SQLquery = "select Distinct VendorCustomerId, customerId, userName, Email, SearchName from " + sFromTable + " IMSView  where 1=1 "
        End If

        If Not String.IsNullOrEmpty(txtCusSearchId.Text) Then
            SQLquery = SQLquery + " and IMSView.VendorCustomerId like '%" + SqlEscape(txtCusSearchId.Text) + "%'"
        End If
        If Not String.IsNullOrEmpty(txtUserName.Text) Then
            SQLquery = SQLquery + " and IMSView.userName like '%" + SqlEscape(txtUserName.Text) + "%'"
        End If


        If Not String.IsNullOrEmpty(txtCusPhoneEmail.Text) Then
            SQLquery = SQLquery + " and IMSView.Email like '%" + SqlEscape(txtCusPhoneEmail.Text) + "%'"
        End If

        If Not String.IsNullOrEmpty(cboRoleId.SelectedValue) Then
            SQLquery = SQLquery + " and IMSView.RoleId = '" + SqlEscape(cboRoleId.SelectedValue) + "'"
        End If

        If chkManualOverride.Checked And chkDisabled.Checked Then
            SQLquery = SQLquery + " and IMSView.ManualOverride = 1 and IMSView.Disabled = 1"

        ElseIf chkManualOverride.Checked Then
            SQLquery = SQLquery + " and IMSView.ManualOverride = 1 "
        ElseIf chkDisabled.Checked Then
            SQLquery = SQLquery + " and IMSView.Disabled = 1 "

        End If
        If Not String.IsNullOrEmpty(txtCusSearchName.Text) Then
            SQLquery = SQLquery + " and IMSView.searchName like '%" + SqlEscape(txtCusSearchName.Text) + "%'"
        End If
        If sRecCount <> "COUNT" Then
            SQLquery = SQLquery + " order by IMSView.SearchName asc"
        Else
            ' Closes the subquery opened in the COUNT branch and gives it the alias SQL Server
            ' requires for a derived table.
            SQLquery = SQLquery + ") IMSCount"

        End If

        BuildSQL = SQLquery

    End Function

End Class
