Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls

Public MustInherit Class RoleConfiguration
    Inherits System.Web.UI.UserControl

    Private nQBEMode As Short = 0 'Query by Example Form
    Private nInsertMode As Short = 1 'Insert Mode
    Private nEditMode As Short = 2 ' Edit Mode
    Private nMode As Short
    Private sUserName As String = String.Empty
    ''' <summary>
    ''' Holds the "TIMSSVersion" app setting read in Page_Load. Every version check in this class
    ''' compares it with "5": "5" means the customer key is a single column, and any other value
    ''' adds a second sub-ID column joined with a bar.
    ''' </summary>
    Private oSSODataAccess As Business.SSODataAccess
    Private oVersion As String = String.Empty


    ''' <summary>
    ''' Runs on every request, first postbacks included, because the data-access object and the
    ''' version and user fields are instance state that starts empty each time the control is built.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If oSSODataAccess Is Nothing Then
                oSSODataAccess = New Business.SSODataAccess
            End If
            ' With no setting, oVersion gets a fixed default that is not "5", so the two-column
            ' customer key branches are taken.
            If Not System.Configuration.ConfigurationManager.AppSettings("TIMSSVersion") Is Nothing Then
                oVersion = System.Configuration.ConfigurationManager.AppSettings("TIMSSVersion")
            Else
                oVersion = "TIMSS7"
            End If

            ' sUserName stays empty unless the session holds a non-empty UserId. It is what gets
            ' passed as the acting user to the role add and update calls.
            If Not Session("UserId") Is Nothing Then
                If Session("UserId").ToString.Length > 0 Then
                    sUserName = Session("UserId").ToString
                End If
            End If

            ' On first display, only the search view (index 3) shows and the role editing panel is
            ' hidden. Later postbacks keep whatever view the user moved to.
            If Not IsPostBack Then
                PnlRoleConfig.Visible = False
                MultiView1.ActiveViewIndex = 3
                Me.btnDelete.Attributes.Add("onClick", "javascript:return confirm('Test Are you sure you want to delete the Role?');")
            End If

            ' The role table list comes back from view state on postbacks, so in practice the
            ' service call behind it runs only while the list is still empty.
            If cboRoleTable.Items.Count < 1 Then
                PopulateRoleTableList()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Button Clicks"

    Private Sub btnEOD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEOD.Click
        SelectTab("EOD")
    End Sub

    Private Sub btnInclusion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInclusion.Click
        SelectTab("INC")
    End Sub

    Private Sub btnExclusion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExclusion.Click
        SelectTab("EXC")
    End Sub

    ''' <summary>
    ''' Highlights the chosen tab button in AliceBlue, puts the other two in LightSkyBlue, and
    ''' switches MultiView1 to view 0, 1 or 2. A tab code other than "EOD", "INC" or "EXC" changes
    ''' nothing.
    ''' </summary>
    Public Sub SelectTab(ByVal sTab As String)
        If sTab = "EOD" Then
            btnEOD.BackColor = System.Drawing.Color.AliceBlue
            btnEOD.BorderColor = System.Drawing.Color.AliceBlue
            btnInclusion.BackColor = System.Drawing.Color.LightSkyBlue
            btnInclusion.BorderColor = System.Drawing.Color.LightSkyBlue
            btnExclusion.BackColor = System.Drawing.Color.LightSkyBlue
            btnExclusion.BorderColor = System.Drawing.Color.LightSkyBlue
            MultiView1.ActiveViewIndex = 0
        ElseIf sTab = "INC" Then
            btnInclusion.BackColor = System.Drawing.Color.AliceBlue
            btnInclusion.BorderColor = System.Drawing.Color.AliceBlue
            btnEOD.BackColor = System.Drawing.Color.LightSkyBlue
            btnEOD.BorderColor = System.Drawing.Color.LightSkyBlue
            btnExclusion.BackColor = System.Drawing.Color.LightSkyBlue
            btnExclusion.BorderColor = System.Drawing.Color.LightSkyBlue
            MultiView1.ActiveViewIndex = 1

        ElseIf sTab = "EXC" Then
            btnExclusion.BackColor = System.Drawing.Color.AliceBlue
            btnExclusion.BorderColor = System.Drawing.Color.AliceBlue
            btnEOD.BackColor = System.Drawing.Color.LightSkyBlue
            btnEOD.BorderColor = System.Drawing.Color.LightSkyBlue
            btnInclusion.BackColor = System.Drawing.Color.LightSkyBlue
            btnInclusion.BorderColor = System.Drawing.Color.LightSkyBlue
            MultiView1.ActiveViewIndex = 2
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        PnlRoleConfig.Visible = False
        MultiView1.ActiveViewIndex = 3
    End Sub

    ''' <summary>
    ''' Goes back from the search view to the editing panel on its first view (EOD) without
    ''' reloading any data.
    ''' </summary>
    Private Sub btnCancelSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelSearch.Click
        PnlRoleConfig.Visible = True
        MultiView1.ActiveViewIndex = 0
    End Sub

    ''' <summary>
    ''' An empty result only registers a client alert. The grid has already been bound to the empty
    ''' table by GetRoles.
    ''' </summary>
    Private Sub btnQueryRole1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQueryRole1.Click
        If Not QueryRole() Then
            Dim sMessage As String = "<script>alert('No Records Found');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sMessage)
        End If
    End Sub

    ''' <summary>
    ''' Builds a prefix LIKE filter from the two search boxes. For example, RoleId "AB" alone gives
    ''' "RoleId like 'AB%'", and both boxes are joined with And. It returns False when GetRoles
    ''' finds no rows.
    ''' </summary>
    Function QueryRole() As Boolean
        Dim sWhere As String = ""
        ' With both boxes empty, "%" is written back into the RoleId box so every role is matched.
        ' Because the box now holds "%", later calls such as after a save or delete take the
        ' single-box branch with "%%", which still matches every role.
        If String.IsNullOrEmpty(txtRoleIdSearch.Text) And String.IsNullOrEmpty(txtRoleDescrSearch.Text) Then
            txtRoleIdSearch.Text = "%"
            sWhere = "RoleId like '" & EscapeSqlText(txtRoleIdSearch.Text) & "'"
            If Not GetRoles(sWhere, "RoleId asc", 1, 50) Then
                Return False
            End If
        Else
            If Not String.IsNullOrEmpty(txtRoleIdSearch.Text) And Not String.IsNullOrEmpty(txtRoleDescrSearch.Text) Then
                sWhere = "RoleId like '" & EscapeSqlText(txtRoleIdSearch.Text) & "%' And RoleDescription like '" & EscapeSqlText(txtRoleDescrSearch.Text) & "%'"
            ElseIf Not String.IsNullOrEmpty(txtRoleIdSearch.Text) Then
                sWhere = "RoleId like '" & EscapeSqlText(txtRoleIdSearch.Text) & "%'"
            ElseIf Not String.IsNullOrEmpty(txtRoleDescrSearch.Text) Then
                sWhere = "RoleDescription like '" & EscapeSqlText(txtRoleDescrSearch.Text) & "%'"
            End If
            If Not GetRoles(sWhere, "RoleId asc", 1, 50) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Doubles each single quote so user text can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil. Nothing is passed back as Nothing.
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal sValue As String) As String
        If sValue Is Nothing Then Return sValue
        Return sValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Shows a client alert listing the required field labels and returns False when a tab's inputs
    ''' are incomplete. A type other than "EOD", "INC" or "EXC" always returns True.
    ''' </summary>
    Private Function ValidateRequiredFields(ByVal sType As String) As Boolean
        Dim sMessage As String
        If sType = "EOD" Then
            ' Seven fields are always required for EOD. The sub-ID column is required only when
            ' oVersion is not "5", which is why the message below leaves out its label for version
            ' "5".
            If (Me.txtRoleID.Text = "" OrElse Me.cboRoleTable.SelectedValue = "" OrElse Me.cbocolumnList.SelectedValue = "" OrElse Me.cboCusLevel.SelectedValue = "" OrElse Not Me.radStartDate.SelectedDate.HasValue OrElse Me.mlEODCustomCriteria.Text = "" OrElse Me.txtEODScheduleEvery.Text = "") Or (Me.cboSubIDColumn.SelectedValue = "" And oVersion <> "5") Then
                If oVersion = "5" Then
                    sMessage = "<script>alert('Following Fields are required:\n- " & Me.lblRoleID.Text & "\n- " & Me.lblRoleTable.Text & "\n- " & Me.lbCusColID.Text & "\n- " & Me.lblCusLevel.Text & "\n- " & Me.lblRoleStartTime.Text & "\n- " & Me.lblEODCustomCriteria.Text & "\n- " & Me.lblEODScheuduleEvery.Text & "');</Script>"
                Else
                    sMessage = "<script>alert('Following Fields are required:\n- " & Me.lblRoleID.Text & "\n- " & Me.lblRoleTable.Text & "\n- " & Me.lbCusColID.Text & "\n- " & Me.lblSubID.Text & "\n- " & Me.lblCusLevel.Text & "\n- " & Me.lblRoleStartTime.Text & "\n- " & Me.lblEODCustomCriteria.Text & "\n- " & Me.lblEODScheuduleEvery.Text & "');</Script>"
                End If
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sMessage)
                Return False
            End If

        ElseIf sType = "INC" Then
            ' For the Inclusion tab, criteria and schedule must be both filled or both empty.
            ' Exactly one filled fails, so an all-empty tab passes and simply means "no inclusion
            ' detail".
            If (String.IsNullOrEmpty(Me.mlIncCustomCriteria.Text) And Not String.IsNullOrEmpty(Me.txtIncScheduleEvery.Text)) Or (String.IsNullOrEmpty(Me.txtIncScheduleEvery.Text) And Not String.IsNullOrEmpty(Me.mlIncCustomCriteria.Text)) Then
                sMessage = "<script>alert('Following Fields are required on Inclusion Tab:\n- " & Me.lblIncCustomCriteria.Text & "\n- " & Me.lblIncScheuduleEvery.Text & "');</Script>"
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sMessage)
                Return False
            End If
        ElseIf sType = "EXC" Then
            ' The Exclusion tab follows the same both-or-neither rule as the Inclusion tab.
            If (String.IsNullOrEmpty(Me.mlExcCustomCriteria.Text) And Not String.IsNullOrEmpty(Me.txtExcScheduleEvery.Text)) Or (String.IsNullOrEmpty(Me.txtExcScheduleEvery.Text) And Not String.IsNullOrEmpty(Me.mlExcCustomCriteria.Text)) Then
                sMessage = "<script>alert('Following Fields are required on Exclusion Tab:\n- " & Me.lblExcCustomCriteria.Text & "\n- " & Me.lblExcScheuduleEvery.Text & "');</Script>"
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sMessage)
                Return False
            End If
        End If
        Return True
    End Function


#End Region

#Region "Role Crud"

    ''' <summary>
    ''' Runs a paged role query through the data-access layer and binds the grid to the third table
    ''' of the returned DataSet (index 2). It returns True only when that table has rows.
    ''' </summary>
    Function GetRoles(Optional ByVal sWhere As String = "1=1", Optional ByVal sSort As String = "Name asc", Optional ByVal nNoPages As Integer = 1, Optional ByVal nPageSize As Integer = 50) As Boolean
        Dim oDs As DataSet
        ' The cell indexes read in PopulateFieldsWithData follow this column order shifted by one
        ' (Cells(1) is RoleId, Cells(5) CustomerID, Cells(9) RoleStartTime, Cells(10)
        ' IsWebEnabled). Reordering these columns moves those cells.
        Dim sSQL As String = "Select RoleId, RoleDescription, IsActive, RoleTableSource, CustomerKeyTemplate as CustomerID, AccessLevelType, "
        sSQL = sSQL & "AccessLevel1Criteria, AccessLevel2Criteria, RoleStartTime, IsWebEnabled "
        sSQL = sSQL & "from IMSRole"
        Try
            oDs = oSSODataAccess.GetRoles(sSQL, sWhere, sSort, nNoPages, nPageSize)
            grdIMSRoleList.DataSource = oDs.Tables(2)
            grdIMSRoleList.DataBind()
            If oDs.Tables(2).Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fetches at most one detail row for a role and update type code ("E", "I" or "X").
    ''' PopulateDetailTab reads the row from Tables(1) of the result.
    ''' </summary>
    Public Function GetRoleDetail(ByVal sRoleID As String, ByVal sUpdateType As String, Optional ByVal sWhere As String = "") As DataSet
        Dim oDs As DataSet
        Dim sSQL As String = "Select TOP 1 RoleId, UpdateType,  IsActive,  SQLCriteria, RunInterval from IMSRoleDetail "

        sSQL = sSQL & "where roleid = '" & EscapeSqlText(sRoleID) & "' and UpdateType = '" & EscapeSqlText(sUpdateType) & "'"
        Try
            oDs = oSSODataAccess.GetRoleDetail(sSQL, sWhere)
            Return oDs
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the ten most recent job rows for a role and update type, newest start time first.
    ''' The job grids bind to this.
    ''' </summary>
    Public Function GetIMSJobInfo(ByVal sRoleID As String, ByVal sUpdateType As String, Optional ByVal sWhere As String = "") As DataSet
        Dim oDs As DataSet
        Dim sSQL As String = "select TOP 10 JobId, JobProcessState, JobStatus, JobStartTime, JobEndTime, Comment from IMSJobs "

        sSQL = sSQL & "where roleid = '" & EscapeSqlText(sRoleID) & "' and jobupdatetype = '" & EscapeSqlText(sUpdateType) & "' order by JobStartTime desc"
        Try
            oDs = oSSODataAccess.GetIMSJobInfo(sSQL)
            Return oDs
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Removes the whole job history for one role and update type, not just the rows shown in the
    ''' grid.
    ''' </summary>
    Public Sub DeleteIMSJobsPerRole(ByVal RoldId As String, ByVal UpdateType As String)
        Dim sDeleteSQL As String = "Delete imsjobs " & "where roleid='" & EscapeSqlText(RoldId) & "' and JobUpdateType='" & EscapeSqlText(UpdateType) & "'"
        oSSODataAccess.ExecuteGenericNonQuerySQLOnSSO(sDeleteSQL)
    End Sub

    ''' <summary>
    ''' Returns the end time of the latest job with status 'Success', or an empty string when no
    ''' such job exists. The same query is sent twice: once to test that a row exists and once to
    ''' read the value.
    ''' </summary>
    Public Function GetLastRunTime(ByVal sRoleId As String, ByVal sUpdateType As String) As String
        Dim sLastRunTime As String = ""

        Dim sSQL As String = "select TOP 1 JobEndTime from IMSJobs "

        sSQL = sSQL & "where roleid = '" & EscapeSqlText(sRoleId) & "' and jobupdatetype = '" & EscapeSqlText(sUpdateType) & "' and JobStatus = 'Success' order by JobEndTime desc"
        Try
            If oSSODataAccess.IsRecordExist(sSQL) Then
                sLastRunTime = oSSODataAccess.GetLastJobRunTime(sSQL)
                Return sLastRunTime
            End If
            Return sLastRunTime
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Clears the editing form before a new role or before another role is loaded. Index 0 of each
    ''' dropdown is the blank item that the populate methods insert, so it means "nothing selected".
    ''' </summary>
    Private Sub ResetControls()
        If cboRoleTable.SelectedIndex > -1 Then cboRoleTable.SelectedIndex = 0

        If oVersion = "5" Then
            If cbocolumnList.SelectedIndex > -1 Then cbocolumnList.SelectedIndex = 0
        Else
            If cbocolumnList.SelectedIndex > -1 Then cbocolumnList.SelectedIndex = 0
            If cboSubIDColumn.SelectedIndex > -1 Then cboSubIDColumn.SelectedIndex = 0
        End If
        Me.txtEODScheduleEvery.Text = ""
        Me.mlEODCustomCriteria.Text = ""
        Me.txtIncScheduleEvery.Text = ""
        Me.mlIncCustomCriteria.Text = ""
        Me.txtExcScheduleEvery.Text = ""
        Me.mlExcCustomCriteria.Text = ""
        ' This line runs with no index guard, so it expects cboCusLevel to already hold at least
        ' one item.
        Me.cboCusLevel.SelectedIndex = 0

        ' Reset other controls
        For ictr As Integer = Me.Controls.Count - 1 To 0 Step -1
            If Not Me.Controls.Item(ictr).ID Is Nothing Then
                If Me.Controls.Item(ictr).ID = "PnlRoleConfig" Then
                    For j As Integer = Me.Controls.Item(ictr).Controls.Count - 1 To 0 Step -1
                        If Not Me.Controls.Item(ictr).Controls.Item(j).ID Is Nothing Then
                            If TypeOf Me.Controls.Item(ictr).Controls(j) Is System.Web.UI.WebControls.TextBox Then
                                With CType(Me.Controls.Item(ictr).Controls(j), System.Web.UI.WebControls.TextBox)
                                    .Text = ""
                                End With
                            End If
                            If TypeOf Me.Controls.Item(ictr).Controls(j) Is System.Web.UI.WebControls.CheckBox Then
                                With CType(Me.Controls.Item(ictr).Controls(j), System.Web.UI.WebControls.CheckBox)
                                    ' Checkboxes are reset to checked, not cleared, so a new role
                                    ' starts active and web-enabled by default.
                                    .Checked = True
                                End With
                            End If
                        End If
                    Next
                Else
                    For j As Integer = Me.Controls.Item(ictr).Controls.Count - 1 To 0 Step -1
                        If Not Me.Controls.Item(ictr).Controls.Item(j).ID Is Nothing Then
                            For k As Integer = Me.Controls.Item(ictr).Controls.Item(j).Controls.Count - 1 To 0 Step -1
                                If Not Me.Controls.Item(ictr).Controls.Item(j).Controls.Item(k).ID Is Nothing Then
                                    If TypeOf Me.Controls.Item(ictr).Controls.Item(j).Controls(k) Is System.Web.UI.WebControls.TextBox Then
                                        With CType(Me.Controls.Item(ictr).Controls.Item(j).Controls(k), System.Web.UI.WebControls.TextBox)
                                            .Text = ""
                                        End With
                                    End If
                                    If TypeOf Me.Controls.Item(ictr).Controls.Item(j).Controls(k) Is System.Web.UI.WebControls.CheckBox Then
                                        With CType(Me.Controls.Item(ictr).Controls.Item(j).Controls(k), System.Web.UI.WebControls.CheckBox)
                                            .Checked = True
                                        End With
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Switches the form to insert mode; SaveRole branches on lblMode. The role ID becomes editable
    ''' again because it is the key of the new row.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ResetControls()
        lblMode.Text = "New"
        Me.txtRoleID.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Saves an existing role. The role row and its EOD detail are updated together, then the
    ''' Inclusion and Exclusion details are each updated or inserted. If the role row is missing,
    ''' lblMode isn't "Edit", or no 'E' detail row exists, nothing is written and True is returned.
    ''' </summary>
    Function UpdateIMSRecord() As Boolean
        Dim bRet As Boolean = True
        Dim sRoleStartTime As String = CStr(Me.radStartDate.SelectedDate)
        Dim sRoleTable As String
        ' The stored customer key is "column | subcolumn" with spaces around the bar for versions
        ' other than "5". PopulateFieldsWithData trims around the bar when splitting it back.
        If oVersion = "5" Then
            sRoleTable = cbocolumnList.SelectedValue
        Else
            sRoleTable = cbocolumnList.SelectedValue & " | " & cboSubIDColumn.SelectedValue
        End If

        If oSSODataAccess.IsRecordExist("Select RoleId from IMSRole where RoleId = '" & EscapeSqlText(Me.txtRoleID.Text) & "'") And lblMode.Text = "Edit" Then
            If oSSODataAccess.IsRecordExist("Select UpdateType from IMSRoleDetail where RoleId = '" & EscapeSqlText(Me.txtRoleID.Text) & "' and UpdateType = 'E'") Then
                ' Both the required-field check and the server-side query check must pass before
                ' anything is written. Each one shows its own message on failure.
                If Not ValidateRequiredFields("EOD") Then Return False
                If Not CheckQuery("EOD", "SAVE") Then
                    Return False
                End If

                ' Schedule values are stored as seconds. ConvertScheduleTime(False, ...)
                ' multiplies the entered number by the minutes-per-unit dropdown value and by 60,
                ' e.g. 2 with unit "60" gives 7200.
                If oSSODataAccess.UpdateIMSRole(Me.txtRoleID.Text, Me.txtRoleDescr.Text, Me.chkIsActive.Checked, _
                                                Me.chkIsWebEnabled.Checked, Me.cboRoleTable.SelectedValue, _
                                                sRoleTable, Convert.ToInt16(Me.cboCusLevel.SelectedValue), _
                                                String.Empty, String.Empty, Convert.ToDateTime(sRoleStartTime), _
                                                sUserName, "E", _
                                                Me.chkEODIsActive.Checked, Me.mlEODCustomCriteria.Text, _
                                                Convert.ToInt32(ConvertScheduleTime(False, Me.txtEODScheduleEvery.Text, "E")), _
                                                sUserName) Then

                    ' An existing Inclusion row is always validated and updated, even when its
                    ' criteria were cleared. An empty criteria with an empty schedule passes
                    ' validation and is written as-is.
                    If oSSODataAccess.IsRecordExist("Select UpdateType from IMSRoleDetail where RoleId = '" & EscapeSqlText(Me.txtRoleID.Text) & "' and UpdateType = 'I'") Then
                        If Not ValidateRequiredFields("INC") Then Return False
                        If Not CheckQuery("INC", "SAVE") Then
                            Return False
                        End If
                        If oSSODataAccess.UpdIMSRoleDetail(Me.txtRoleID.Text, "I", Me.chkIncIsActive.Checked, Me.mlIncCustomCriteria.Text, Convert.ToInt32(ConvertScheduleTime(False, Me.txtIncScheduleEvery.Text, "I")), sUserName) Then
                            bRet = True
                        Else
                            Return False
                        End If
                    Else ' Insert
                        ' A new Inclusion row is added only when criteria text exists and
                        ' validation passes. A failed validation here registers its alert and
                        ' skips the insert, and the method carries on.
                        If Not String.IsNullOrEmpty(Me.mlIncCustomCriteria.Text) AndAlso ValidateRequiredFields("INC") Then
                            If Not CheckQuery("INC", "SAVE") Then
                                Return False
                            End If
                            If oSSODataAccess.AddIMSRoleDetail(Me.txtRoleID.Text, "I", Me.chkIncIsActive.Checked, Me.mlIncCustomCriteria.Text, Convert.ToInt32(ConvertScheduleTime(False, Me.txtIncScheduleEvery.Text, "I")), sUserName) Then
                                Me.lblMode.Text = "Edit"

                                bRet = True
                            Else
                                Return False
                            End If
                        End If
                    End If


                    ' The Exclusion detail follows the same update-or-insert rules as the
                    ' Inclusion detail above.
                    If oSSODataAccess.IsRecordExist("Select UpdateType from IMSRoleDetail where RoleId = '" & EscapeSqlText(Me.txtRoleID.Text) & "' and UpdateType = 'X'") Then
                        If Not ValidateRequiredFields("EXC") Then Return False
                        If Not CheckQuery("EXC", "SAVE") Then
                            Return False
                        End If

                        If oSSODataAccess.UpdIMSRoleDetail(Me.txtRoleID.Text, "X", Me.chkExcIsActive.Checked, Me.mlExcCustomCriteria.Text, Convert.ToInt32(ConvertScheduleTime(False, Me.txtExcScheduleEvery.Text, "X")), sUserName) Then
                            bRet = True
                        Else
                            Return False
                        End If
                    Else ' Insert
                        If Not String.IsNullOrEmpty(Me.mlExcCustomCriteria.Text) AndAlso ValidateRequiredFields("EXC") Then
                            If Not CheckQuery("EXC", "SAVE") Then
                                Return False
                            End If
                            If oSSODataAccess.AddIMSRoleDetail(Me.txtRoleID.Text, "X", Me.chkExcIsActive.Checked, Me.mlExcCustomCriteria.Text, Convert.ToInt32(ConvertScheduleTime(False, Me.txtExcScheduleEvery.Text, "X")), sUserName) Then
                                Me.lblMode.Text = "Edit"

                                bRet = True
                            Else
                                Return False
                            End If
                        End If
                    End If


                Else
                    Return False
                End If
            End If
        End If

        Return bRet
    End Function
    ''' <summary>
    ''' Adds a new role together with its EOD detail in one data-access call. Inclusion and
    ''' Exclusion details are then added only for tabs with criteria text. On any failure it returns
    ''' False, and the row it has already added stays.
    ''' </summary>
    Function InsertIMSRecord() As Boolean
        Dim sRoleStartTime As String = CStr(radStartDate.SelectedDate)
        Dim sRoleTable As String
        If oVersion = "5" Then
            sRoleTable = cbocolumnList.SelectedValue
        Else
            sRoleTable = cbocolumnList.SelectedValue & " | " & cboSubIDColumn.SelectedValue
        End If
        If ValidateRequiredFields("EOD") AndAlso CheckQuery("EOD", "SAVE") Then
            If oSSODataAccess.AddIMSRole(Me.txtRoleID.Text, Me.txtRoleDescr.Text, Me.chkIsActive.Checked, _
                                                Me.chkIsWebEnabled.Checked, Me.cboRoleTable.SelectedValue, _
                                                sRoleTable, Convert.ToInt16(Me.cboCusLevel.SelectedValue), _
                                                String.Empty, String.Empty, Convert.ToDateTime(sRoleStartTime), _
                                                sUserName, "E", _
                                                Me.chkEODIsActive.Checked, Me.mlEODCustomCriteria.Text, _
                                                Convert.ToInt32(ConvertScheduleTime(False, Me.txtEODScheduleEvery.Text, "E"))) Then
                ' The mode becomes "Edit" right after the role row exists. A later failure on a
                ' detail insert then makes the next save take the update path, instead of being
                ' stopped by the duplicate-ID check.
                Me.lblMode.Text = "Edit"

                If Not String.IsNullOrEmpty(Me.mlIncCustomCriteria.Text) AndAlso ValidateRequiredFields("INC") Then
                    If Not CheckQuery("INC", "SAVE") Then
                        Return False
                    End If
                    If oSSODataAccess.AddIMSRoleDetail(Me.txtRoleID.Text, "I", Me.chkIncIsActive.Checked, Me.mlIncCustomCriteria.Text, Convert.ToInt32(ConvertScheduleTime(False, Me.txtIncScheduleEvery.Text, "I")), sUserName) Then
                        Me.lblMode.Text = "Edit"
                    Else
                        Return False
                    End If

                End If
                If Not String.IsNullOrEmpty(Me.mlExcCustomCriteria.Text) AndAlso ValidateRequiredFields("EXC") Then
                    If Not CheckQuery("EXC", "SAVE") Then
                        Return False
                    End If
                    If oSSODataAccess.AddIMSRoleDetail(Me.txtRoleID.Text, "X", Me.chkExcIsActive.Checked, Me.mlExcCustomCriteria.Text, Convert.ToInt32(ConvertScheduleTime(False, Me.txtExcScheduleEvery.Text, "X")), sUserName) Then
                        Me.lblMode.Text = "Edit"
                    Else
                        Return False
                    End If

                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function

    Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveRole()
    End Sub

    ''' <summary>
    ''' Copies the selected grid row into the editing form using fixed cell positions that match
    ''' GetRoles' SELECT list. An index at or past the row count leaves the form untouched.
    ''' </summary>
    Public Sub PopulateFieldsWithData(ByVal nNewIndex As Integer)
        If nNewIndex < grdIMSRoleList.Rows.Count Then
            Me.txtRoleID.Text = grdIMSRoleList.Rows(nNewIndex).Cells(1).Text
            Me.txtRoleDescr.Text = grdIMSRoleList.Rows(nNewIndex).Cells(2).Text
            If grdIMSRoleList.Rows(nNewIndex).Cells(3).Text = "True" Then
                Me.chkIsActive.Checked = True
            Else
                Me.chkIsActive.Checked = False
            End If
            If grdIMSRoleList.Rows(nNewIndex).Cells(10).Text = "True" Then
                Me.chkIsWebEnabled.Checked = True
            Else
                Me.chkIsWebEnabled.Checked = False
            End If
            Me.txtRoleTable.Text = grdIMSRoleList.Rows(nNewIndex).Cells(4).Text
            Me.cboRoleTable.SelectedValue = grdIMSRoleList.Rows(nNewIndex).Cells(4).Text
            Me.txtCusColID.Text = grdIMSRoleList.Rows(nNewIndex).Cells(5).Text
            ' The column dropdowns must be rebound for this row's table before a column can be
            ' selected in them.
            PopulateColumnList(Me.cboRoleTable.SelectedValue)


            If oVersion = "5" Then
                Me.cbocolumnList.SelectedValue = grdIMSRoleList.Rows(nNewIndex).Cells(5).Text.ToUpper
            Else
                ' Splits "column | subcolumn" at the bar. For "CUST_ID | SUB_ID", InStr gives 9,
                ' Left takes 8 characters and Right takes 20 - 9 = 11, and both parts are trimmed.
                ' A value with no bar, or one starting with it, takes the single-column branch.
                If (grdIMSRoleList.Rows(nNewIndex).Cells(5).Text.IndexOf("|") > 0) Then
                    Try
                        Me.cbocolumnList.SelectedValue = LTrim(RTrim(Left(grdIMSRoleList.Rows(nNewIndex).Cells(5).Text, InStr(grdIMSRoleList.Rows(nNewIndex).Cells(5).Text, "|") - 1)))
                        Me.cboSubIDColumn.SelectedValue = LTrim(RTrim(Right(grdIMSRoleList.Rows(nNewIndex).Cells(5).Text, grdIMSRoleList.Rows(nNewIndex).Cells(5).Text.Length - InStr(grdIMSRoleList.Rows(nNewIndex).Cells(5).Text, "|"))))
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Me.cbocolumnList.SelectedValue = LTrim(RTrim(grdIMSRoleList.Rows(nNewIndex).Cells(5).Text)) 'customer Column
                        Me.cboSubIDColumn.SelectedValue = "0"
                    Catch ex As Exception
                    End Try

                End If
            End If

            ' Only access levels 0, 1 and 2 are mapped. Any other value keeps the dropdown's
            ' current selection.
            If grdIMSRoleList.Rows(nNewIndex).Cells(6).Text = "0" Then
                Me.cboCusLevel.SelectedValue = "0"
            ElseIf grdIMSRoleList.Rows(nNewIndex).Cells(6).Text = "1" Then
                Me.cboCusLevel.SelectedValue = "1"
            ElseIf grdIMSRoleList.Rows(nNewIndex).Cells(6).Text = "2" Then
                Me.cboCusLevel.SelectedValue = "2"
            End If

            Me.radStartDate.SelectedDate = CType(grdIMSRoleList.Rows(nNewIndex).Cells(9).Text, DateTime)
            If Not String.IsNullOrEmpty(Me.txtRoleID.Text) Then
                ' The stored table and customer key are passed on so the SQL preview labels are
                ' built from the saved values, not from the dropdowns.
                PopulateDetailTab("EOD", Me.txtRoleTable.Text, grdIMSRoleList.Rows(nNewIndex).Cells(5).Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the EOD, Inclusion and Exclusion detail rows and their recent jobs into the three
    ''' tabs. Every tab is filled only when the EOD job query returns at least one table. A tab
    ''' whose detail row is missing keeps the values ResetControls gave it.
    ''' </summary>
    Public Sub PopulateDetailTab(ByVal sTab As String, ByVal SourceTableName As String, ByVal SourceTemplateKey As String)
        Dim oDstEOD As DataSet = GetRoleDetail(Me.txtRoleID.Text, "E")
        Dim oDstIMSEODJob As DataSet = GetIMSJobInfo(Me.txtRoleID.Text, "E")
        If Not oDstIMSEODJob Is Nothing AndAlso Not oDstIMSEODJob.Tables Is Nothing AndAlso oDstIMSEODJob.Tables.Count > 0 Then
            Me.grdEODIMSJob.DataSource = oDstIMSEODJob.Tables(0)
            Me.grdEODIMSJob.DataBind()

            If oDstEOD.Tables(1).Rows.Count > 0 And Not String.IsNullOrEmpty(Convert.ToString(oDstEOD.Tables(1).Rows(0).Item("RoleId"))) Then
                If Not String.IsNullOrEmpty(Convert.ToString(oDstEOD.Tables(1).Rows(0).Item("RoleId"))) Then
                    Me.chkEODIsActive.Checked = Convert.ToBoolean(oDstEOD.Tables(1).Rows(0).Item("IsActive"))
                    Me.mlEODCustomCriteria.Text = Convert.ToString(oDstEOD.Tables(1).Rows(0).Item("SQLCriteria"))
                    ' Called for its side effect: it converts the stored seconds back into a
                    ' number plus a unit and fills that tab's schedule textbox and unit dropdown.
                    ConvertScheduleTime(True, Convert.ToString(oDstEOD.Tables(1).Rows(0).Item("RunInterval")), "E")
                    Me.lblSQLValueEOD.Text = oSSODataAccess.BuildJobQuery(SourceTemplateKey, SourceTableName, Convert.ToString(oDstEOD.Tables(1).Rows(0).Item("SQLCriteria")))
                End If
            End If

            Dim oDstINC As DataSet = GetRoleDetail(Me.txtRoleID.Text, "I")
            Dim oDstIMSINCJob As DataSet = GetIMSJobInfo(Me.txtRoleID.Text, "I")
            Me.grdINCIMSJob.DataSource = oDstIMSINCJob
            Me.grdINCIMSJob.DataBind()
            If oDstINC.Tables(1).Rows.Count > 0 Then
                If Not String.IsNullOrEmpty(Convert.ToString(oDstINC.Tables(1).Rows(0).Item("RoleId"))) Then
                    Me.chkIncIsActive.Checked = Convert.ToBoolean(oDstINC.Tables(1).Rows(0).Item("IsActive"))
                    Me.mlIncCustomCriteria.Text = Convert.ToString(oDstINC.Tables(1).Rows(0).Item("SQLCriteria"))
                    ConvertScheduleTime(True, Convert.ToString(oDstINC.Tables(1).Rows(0).Item("RunInterval")), "I")

                    Me.lblSQLSourceValueInc.Text = oSSODataAccess.BuildJobQuery(SourceTemplateKey, SourceTableName, Convert.ToString(oDstINC.Tables(1).Rows(0).Item("SQLCriteria")))
                End If
            End If

            Dim oDstEXC As DataSet = GetRoleDetail(Me.txtRoleID.Text, "X")
            Dim oDstIMSEXCJob As DataSet = GetIMSJobInfo(Me.txtRoleID.Text, "X")
            Me.grdEXCIMSJob.DataSource = oDstIMSEXCJob
            Me.grdEXCIMSJob.DataBind()
            If oDstEXC.Tables(1).Rows.Count > 0 Then
                If Not String.IsNullOrEmpty(Convert.ToString(oDstEXC.Tables(1).Rows(0).Item("RoleId"))) Then
                    Me.chkExcIsActive.Checked = Convert.ToBoolean(oDstEXC.Tables(1).Rows(0).Item("IsActive"))
                    Me.mlExcCustomCriteria.Text = Convert.ToString(oDstEXC.Tables(1).Rows(0).Item("SQLCriteria"))
                    ConvertScheduleTime(True, Convert.ToString(oDstEXC.Tables(1).Rows(0).Item("RunInterval")), "X")

                    Me.lblSQLSourceValueExc.Text = oSSODataAccess.BuildJobQuery(SourceTemplateKey, SourceTableName, Convert.ToString(oDstEXC.Tables(1).Rows(0).Item("SQLCriteria")))
                End If
            End If
        End If
    End Sub

#End Region

#Region "start time, sql criteria field, popup calendar"

    ''' <summary>
    ''' "Parse" shows a date string in the start-date box and copies its hour and minute into the
    ''' dropdowns. "Build" returns year-month-day with no zero padding, plus the dropdown hour and
    ''' minute. An empty sDate leaves every part at 0. Any other process returns "".
    ''' </summary>
    Public Function BuildParseDate(ByVal sProcess As String, Optional ByVal sDate As String = "") As String
        Dim nDay, nHour, nMinute, nMonth, nYear As Integer

        If Not String.IsNullOrEmpty(sDate) Then
            Dim dDateTime As DateTime = Convert.ToDateTime(sDate)
            nDay = DateAndTime.Day(dDateTime)
            nMonth = DateAndTime.Month(dDateTime)
            nYear = DateAndTime.Year(dDateTime)
            nHour = DateAndTime.Hour(dDateTime)
            nMinute = DateAndTime.Minute(dDateTime)
        End If
        If sProcess = "Parse" Then
            Me.txtStartDate.Text = sDate
            Me.cboStartHours.SelectedValue = nHour.ToString
            Me.cboStartMinutes.SelectedValue = nMinute.ToString
            Return Me.txtStartDate.Text
        ElseIf sProcess = "Build" Then
            Return nYear.ToString & "-" & nMonth.ToString & "-" & nDay.ToString & " " & Me.cboStartHours.SelectedValue & ":" & Me.cboStartMinutes.SelectedValue
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Builds the client call that opens the popup calendar for a textbox. It passes the current
    ''' culture's short date pattern, its month names and its three-letter day abbreviations, each
    ''' as a comma-separated list.
    ''' </summary>
    Shared Function InvokePopupCal(ByVal Field As TextBox) As String
        Dim delimStr As Char() = New Char(1) {","c, " "c}
        Dim aMonth As String = ""
        For Each sMonth As String In System.Globalization.DateTimeFormatInfo.CurrentInfo.MonthNames ' Gets the month names from server.
            aMonth += sMonth + ","
        Next
        ' MonthNames has a thirteenth, empty entry, so the loop ends with two commas. TrimEnd
        ' removes all trailing commas and spaces.
        aMonth = aMonth.TrimEnd(delimStr)
        Dim aDay As String = ""
        For Each sDay As String In System.Globalization.DateTimeFormatInfo.CurrentInfo.DayNames ' Gets the day names from server.
            aDay += sDay.Substring(0, 3) + ","
        Next
        aDay = aDay.TrimEnd(delimStr)
        Dim aFormat As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern ' Gets the short date format.
        Return "javascript:popupCal('Cal','" + Field.ClientID + "','" + aFormat + "','" + aMonth + "','" + aDay + "');"

    End Function

    ''' <summary>
    ''' Opens the clicked role for editing. The form is reset first so fields from the previous role
    ''' don't carry over into tabs this role has no data for. The role ID is locked because updates
    ''' find the row by it.
    ''' </summary>
    Private Sub grdIMSRoleList_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewSelectEventArgs) Handles grdIMSRoleList.SelectedIndexChanging
        Dim nNewIndex As Integer = e.NewSelectedIndex
        Me.lblMode.Text = "Edit"
        ResetControls()
        PopulateFieldsWithData(nNewIndex)
        PnlRoleConfig.Visible = True
        SelectTab("EOD")
        Me.txtRoleID.ReadOnly = True
    End Sub

    ''' <summary>
    ''' With bDisplay True, converts stored seconds into a number plus a minutes-per-unit value. For
    ''' example, 7200 becomes 120 minutes, which falls in the 60–1440 range and shows 2 with unit
    ''' "60". With bDisplay False, it returns number × unit × 60 as a string. An unknown type
    ''' returns "".
    ''' </summary>
    Public Function ConvertScheduleTime(ByVal bDisplay As Boolean, ByVal sMinutes As String, ByVal sUpdateType As String) As String

        ' Display
        If bDisplay Then
            ' The stored value is in seconds, so this first step turns it into minutes. The
            ' thresholds below (60 and 1440) are minutes per hour and per day.
            sMinutes = (Convert.ToDouble(sMinutes) / 60).ToString
            If Convert.ToDouble(sMinutes) < 60 Then
                If sUpdateType = "E" Then
                    Me.txtEODScheduleEvery.Text = sMinutes
                    Me.cboEODEvery.SelectedValue = "1"
                    Return Me.txtEODScheduleEvery.Text
                ElseIf sUpdateType = "I" Then
                    Me.txtIncScheduleEvery.Text = sMinutes
                    Me.cboIncEvery.SelectedValue = "1"
                    Return Me.txtEODScheduleEvery.Text
                ElseIf sUpdateType = "X" Then
                    Me.txtExcScheduleEvery.Text = sMinutes
                    Me.cboExcEvery.SelectedValue = "1"
                    Return Me.txtEODScheduleEvery.Text
                End If

            ElseIf Convert.ToDouble(sMinutes) >= 60 And Convert.ToDouble(sMinutes) < 1440 Then
                If sUpdateType = "E" Then
                    Me.txtEODScheduleEvery.Text = (Convert.ToDouble(sMinutes) / 60).ToString
                    Me.cboEODEvery.SelectedValue = "60"
                    Return Me.txtEODScheduleEvery.Text
                ElseIf sUpdateType = "I" Then
                    Me.txtIncScheduleEvery.Text = (Convert.ToDouble(sMinutes) / 60).ToString
                    Me.cboIncEvery.SelectedValue = "60"
                    Return Me.txtEODScheduleEvery.Text
                ElseIf sUpdateType = "X" Then
                    Me.txtExcScheduleEvery.Text = (Convert.ToDouble(sMinutes) / 60).ToString
                    Me.cboExcEvery.SelectedValue = "60"
                    Return Me.txtEODScheduleEvery.Text
                End If

            ElseIf Convert.ToDouble(sMinutes) >= 1440 Then
                If sUpdateType = "E" Then
                    Me.txtEODScheduleEvery.Text = (Convert.ToDouble(sMinutes) / 1440).ToString
                    Me.cboEODEvery.SelectedValue = "1440"
                    Return Me.txtEODScheduleEvery.Text
                ElseIf sUpdateType = "I" Then
                    Me.txtIncScheduleEvery.Text = (Convert.ToDouble(sMinutes) / 1440).ToString
                    Me.cboIncEvery.SelectedValue = "1440"
                    Return Me.txtEODScheduleEvery.Text
                ElseIf sUpdateType = "X" Then
                    Me.txtExcScheduleEvery.Text = (Convert.ToDouble(sMinutes) / 1440).ToString
                    Me.cboExcEvery.SelectedValue = "1440"
                    Return Me.txtEODScheduleEvery.Text
                End If

            End If
        Else
            If sUpdateType = "E" Then
                Return (Convert.ToDouble(Me.txtEODScheduleEvery.Text) * Convert.ToDouble(Me.cboEODEvery.SelectedValue) * 60).ToString
            ElseIf sUpdateType = "I" Then
                Return (Convert.ToDouble(Me.txtIncScheduleEvery.Text) * Convert.ToDouble(Me.cboIncEvery.SelectedValue) * 60).ToString
            ElseIf sUpdateType = "X" Then
                Return (Convert.ToDouble(Me.txtExcScheduleEvery.Text) * Convert.ToDouble(Me.cboExcEvery.SelectedValue) * 60).ToString

            End If
        End If
        Return ""
    End Function

#End Region

#Region "Menu Redirect"

    Private Sub lnkCustomerList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCustomerList.Click
        ' Passing True ends the current response, so nothing after the redirect runs. The customer
        ' list and manager links both go to the same tab.
        Response.Redirect("default.aspx?tabname=RoleManagement", True)
    End Sub

    Private Sub lnkManager_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkManager.Click
        Response.Redirect("default.aspx?tabname=RoleManagement", True)
    End Sub

    Private Sub lnkVendor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkVendor.Click
        Response.Redirect("default.aspx?tabname=VendorManagement", True)
    End Sub

#End Region '"Menu Redirect"

#Region " CheckQuery Buttons "
    Private Sub btnEODCheckQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEODCheckQuery.Click
        CheckQuery("EOD", "CHECK")
    End Sub

    Private Sub btnExcCheckQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcCheckQuery.Click
        CheckQuery("EXC", "CHECK")
    End Sub

    Private Sub btnIncCheckQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIncCheckQuery.Click
        CheckQuery("INC", "CHECK")
    End Sub
    ''' <summary>
    ''' Checks a tab's query on the server without fetching data: " and 1=2" is appended so the
    ''' statement can return no rows. A success popup appears on both the check buttons and the save
    ''' path. Service errors are HTML-encoded into an error popup, and a plain False result shows no
    ''' message.
    ''' </summary>
    Function CheckQuery(ByVal sTab As String, ByVal sMode As String) As Boolean
        Dim sSQL As String = BuildQuery(sTab, "1=2")
        Try
            If ValidateSQLQuery(sSQL) Then
                ShowPopupMessage("SQL executed sucessfully.", True)

                Return True
            End If
            Return False

        Catch ex As Exception
            ShowPopupMessage("Error: " & System.Web.HttpUtility.HtmlEncode(ex.Message), False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Binds the table-name dropdown and inserts a blank first item. The required-field check
    ''' treats "" as missing, and ResetControls relies on index 0 being blank. Any error is rethrown
    ''' as an ApplicationException that carries the full exception text.
    ''' </summary>
    Function PopulateRoleTableList() As Boolean
        Dim dSet As DataSet
        Try
            dSet = GetTableList()
            cboRoleTable.DataSource = dSet.Tables(0).DefaultView
            cboRoleTable.DataBind()
            cboRoleTable.Items.Insert(0, "")
        Catch ex As Exception
            Throw New System.ApplicationException(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Calls a stored procedure through the data service client with the session's UserId and Pwd.
    ''' Both must be set, or ToString fails on Nothing. Each table_name element in the returned XML
    ''' becomes one row.
    ''' </summary>
    Public Function GetTableList() As DataSet
        Dim spRequest As New Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureRequest
        spRequest.StoredProcedureName = "GetTableList"
        spRequest.IsUserDefinedFunction = False
        'Call the service and after getting the result, use the XDocument LINQ API to get the data 
        Dim output = (New SvcClient(Me.Session("UserId").ToString(), Me.Session("Pwd").ToString()).Post(Of Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureOutput)("GetStoredProcedureDataXML", spRequest))
        Dim outputDocument As XDocument = XDocument.Parse(output.Data)
        Return ConvertToDataset(outputDocument, "table_name")
    End Function

    Private Function ValidateSQLQuery(ByVal sqlQuery As String) As Boolean
        Dim spRequest As New Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureRequest
        Dim sqlSPParam As New Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureParameter
        sqlSPParam.Name = "@ip_sql_query"
        sqlSPParam.Value = sqlQuery
        ' The procedure receives the full statement as its single input parameter.
        sqlSPParam.Direction = 1
        Dim spParameterList As New System.Data.Services.Client.DataServiceCollection(Of Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureParameter)(Nothing, System.Data.Services.Client.TrackingMode.None)
        spParameterList.Add(sqlSPParam)
        spRequest.StoredProcedureName = "ValidateSQLQuery"
        spRequest.SPParameterList = spParameterList
        spRequest.IsUserDefinedFunction = False
        'Call the service and after getting the result, use the XDocument LINQ API to get the data 
        Dim output = (New SvcClient(Me.Session("UserId").ToString(), Me.Session("Pwd").ToString()).Post(Of Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureOutput)("GetStoredProcedureDataXML", spRequest))
        Dim outputDocument As XDocument = XDocument.Parse(output.Data)
        ' The query counts as valid only when the first error_message_statement value is "0". An
        ' empty response gives no rows and therefore False.
        Dim r As DataSet = ConvertToDataset(outputDocument, "error_message_statement")
        If Not r Is Nothing AndAlso
        Not r.Tables Is Nothing AndAlso
        r.Tables.Count > 0 AndAlso
        r.Tables(0).Rows.Count > 0 AndAlso r.Tables(0).Rows(0).Item(0).ToString = "0" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Flattens every element named DescName, at any depth, into a one-column table named after it.
    ''' Elements whose text is empty are skipped, and XElement.Value joins the text of nested
    ''' children.
    ''' </summary>
    Private Function ConvertToDataset(ByVal oDoc As XDocument, ByVal DescName As String) As DataSet
        Dim drow As DataRow
        Dim Edoc As XElement
        Dim sValue As String
        Dim ds As New DataSet
        ds.Tables.Add()
        ds.Tables(0).Columns.Add(DescName)
        For Each Edoc In oDoc.Descendants(DescName)
            sValue = Edoc.Value
            If sValue.Length > 0 Then
                drow = ds.Tables(0).NewRow
                drow(0) = sValue
                ds.Tables(0).Rows.Add(drow)
            End If
        Next
        Return ds
    End Function


    ''' <summary>
    ''' Works like GetTableList but passes the table name as a parameter and collects column_name
    ''' elements.
    ''' </summary>
    Public Function GetColumnList(ByVal tableName As String) As DataSet
        Dim spRequest As New Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureRequest
        Dim sqlSPParam As New Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureParameter
        sqlSPParam.Name = "@ip_table_name"
        sqlSPParam.Value = tableName
        sqlSPParam.Direction = 1
        Dim spParameterList As New System.Data.Services.Client.DataServiceCollection(Of Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureParameter)(Nothing, System.Data.Services.Client.TrackingMode.None)
        spParameterList.Add(sqlSPParam)
        spRequest.StoredProcedureName = "GetColumnList"
        spRequest.SPParameterList = spParameterList
        spRequest.IsUserDefinedFunction = False
        'Call the service and after getting the result, use the XDocument LINQ API to get the data 
        Dim output = (New SvcClient(Me.Session("UserId").ToString(), Me.Session("Pwd").ToString()).Post(Of Personify.DataServices.Connect.PersonifyDataSvc.StoredProcedureOutput)("GetStoredProcedureDataXML", spRequest))
        Dim outputDocument As XDocument = XDocument.Parse(output.Data)
        Return ConvertToDataset(outputDocument, "column_name")
    End Function

    ''' <summary>
    ''' The column list comes from cboRoleTable's current selection. The sub-ID dropdown is bound to
    ''' the same columns only when oVersion is not "5". Each list gets a blank first item.
    ''' </summary>
    Function PopulateColumnList(ByVal sRoleTable As String) As Boolean
        Dim dSet As DataSet
        Try
            dSet = GetColumnList(Me.cboRoleTable.SelectedValue)
            cbocolumnList.DataSource = dSet.Tables(0).DefaultView
            cbocolumnList.DataBind()
            cbocolumnList.Items.Insert(0, "")
            If oVersion <> "5" Then
                Me.cboSubIDColumn.DataSource = dSet.Tables(0).DefaultView
                Me.cboSubIDColumn.DataBind()
                Me.cboSubIDColumn.Items.Insert(0, "")
            End If
        Catch ex As Exception
            Throw New System.ApplicationException(ex.ToString())
        End Try
    End Function
    Private Sub cboRoleTable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRoleTable.SelectedIndexChanged
        PopulateColumnList(cboRoleTable.SelectedValue)
    End Sub
    ''' <summary>
    ''' Asks the data-access layer to build a tab's job query from the dropdown selections and that
    ''' tab's criteria text. An extra condition, if given, is appended with " and ". This key uses a
    ''' bar with no spaces, unlike the "column | subcolumn" value that saves store.
    ''' </summary>
    Function BuildQuery(ByVal sTab As String, Optional ByVal sAddWhere As String = "") As String
        Dim sSQL As String = String.Empty
        Dim sSourceTable As String
        If oVersion = "5" Then
            sSourceTable = Me.cbocolumnList.SelectedValue
        Else
            sSourceTable = Me.cbocolumnList.SelectedValue & "|" & Me.cboSubIDColumn.SelectedValue
        End If
        Select Case sTab
            Case "EOD"
                sSQL = oSSODataAccess.BuildJobQuery(sSourceTable, Me.cboRoleTable.SelectedValue, Me.mlEODCustomCriteria.Text)
            Case "INC"
                sSQL = oSSODataAccess.BuildJobQuery(sSourceTable, Me.cboRoleTable.SelectedValue, Me.mlIncCustomCriteria.Text)
            Case "EXC"
                sSQL = oSSODataAccess.BuildJobQuery(sSourceTable, Me.cboRoleTable.SelectedValue, Me.mlExcCustomCriteria.Text)
        End Select
        If Not String.IsNullOrEmpty(sAddWhere) Then
            sSQL = sSQL & " and " & sAddWhere
        End If
        Return sSQL
    End Function
#End Region
    ''' <summary>
    ''' Dispatches on lblMode. "Edit" updates, "New" inserts after a duplicate-ID check, and any
    ''' other mode (such as "Search" after a delete) does nothing. A success locks the role ID and
    ''' reruns the search so the grid shows the saved row.
    ''' </summary>
    Sub SaveRole()
        Dim sMessage As String
        If Me.lblMode.Text = "Edit" Then
            If Not UpdateIMSRecord() Then
                Return
            Else
                Me.lblMode.Text = "Edit"
                Me.txtRoleID.ReadOnly = True
                QueryRole()
            End If

        End If
        ' This second If isn't an ElseIf. A successful edit leaves lblMode at "Edit", so the
        ' insert branch never runs after it.
        If Me.lblMode.Text = "New" Then
            If IsRoleExist(Me.txtRoleID.Text) Then
                sMessage = "<script>alert('Role Id: " & System.Web.HttpUtility.JavaScriptStringEncode(Me.txtRoleID.Text) & "already Exists. Please enter different Role Id.');</Script>"
                ' Client script blocks are keyed by type and key, and a second block with the same
                ' key in one request is ignored. That is why separate keys matter when two alerts
                ' could fall in the same request.
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Infirmation", sMessage)
                Return
            End If
            If Not InsertIMSRecord() Then
                Return
            Else
                Me.lblMode.Text = "Edit"
                Me.txtRoleID.ReadOnly = True
                QueryRole()
            End If
        End If
    End Sub

    Private Sub btnEODSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEODSave.Click
        SaveRole()
    End Sub

    Private Sub btnEXCSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEXCSave.Click
        SaveRole()
    End Sub

    Private Sub btnINCSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnINCSave.Click
        SaveRole()
    End Sub

    ''' <summary>
    ''' Returns whatever count the data-access delete reports. If that call fails, a popup is shown
    ''' and the function falls through to Integer's default of 0, which btnDelete_Click treats as
    ''' "nothing deleted".
    ''' </summary>
    Private Function DeleteIMSRole(ByVal sRoleID As String) As Integer
        sRoleID = "RoleId = '" & EscapeSqlText(sRoleID) & "'"
        Try
            Return oSSODataAccess.DeleteIMSRole(sRoleID)
        Catch ex As Exception
            ShowPopupMessage("Error: " & System.Web.HttpUtility.HtmlEncode(ex.Message), False)
        End Try
    End Function

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If DeleteIMSRole(Me.txtRoleID.Text) > 0 Then
            Dim sMessage As String = "<script>alert('Record Deleted Sucessfully?');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Infirmation", sMessage)
            ResetControls()
            ' "Search" mode makes SaveRole do nothing until a role is selected again or New is
            ' pressed.
            Me.lblMode.Text = "Search"
            QueryRole()
        End If
    End Sub

    ''' <summary>
    ''' Only turns the sub-ID label and dropdown on for versions other than "5". For "5" they keep
    ''' whatever visibility they already have.
    ''' </summary>
    Private Sub cboSubIDColumn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubIDColumn.Load
        If oVersion <> "5" Then
            Me.lblSubID.Visible = True
            Me.cboSubIDColumn.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Does the same as btnNew and also opens the editing panel on the EOD view. Only the EOD
    ''' button is recolored, so the other tab buttons keep their current colors.
    ''' </summary>
    Private Sub btnNew2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew2.Click
        btnEOD.BackColor = System.Drawing.Color.AliceBlue
        btnEOD.BorderColor = System.Drawing.Color.AliceBlue
        PnlRoleConfig.Visible = True
        ResetControls()
        lblMode.Text = "New"
        Me.txtRoleID.ReadOnly = False
        MultiView1.ActiveViewIndex = 0
    End Sub

    ''' <summary>
    ''' Only warns. The invalid text stays in the box.
    ''' </summary>
    Private Sub txtStartDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartDate.TextChanged
        If Not IsDate(txtStartDate.Text) Then
            Dim sMessage As String = "<script>alert('Not a valid Start Date. Please correct the date.');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Infirmation", sMessage)
        End If
    End Sub

    ''' <summary>
    ''' True only when a role row with this ID exists. A lookup error shows the JavaScript-encoded
    ''' exception text in an alert and returns False, so the insert then goes ahead.
    ''' </summary>
    Private Function IsRoleExist(ByVal sRoleId As String) As Boolean
        Dim sMessage As String
        Dim sSQL As String = " Select RoleId from IMSRole where RoleId = '" & EscapeSqlText(sRoleId) & "'"
        Try
            If oSSODataAccess.IsRecordExist(sSQL) Then
                Return True
            End If
        Catch ex As Exception
            sMessage = "<script>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(ex.ToString()) & "');</Script>"
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "Information", sMessage)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Adds a new centered, fading tooltip to this control on each call and shows it. Both kinds
    ''' need a manual close; error popups are larger. The message goes into a Label as HTML, so
    ''' callers HTML-encode exception text, and the leading breaks only push the text down inside
    ''' the box.
    ''' </summary>
    Public Sub ShowPopupMessage(ByVal message As String, Optional ByVal IsSuccess As Boolean = True)

        Dim popupControl As New Telerik.Web.UI.RadToolTip()
        Controls.Add(popupControl)
        With popupControl
            .Position = Telerik.Web.UI.ToolTipPosition.Center
            .RelativeTo = Telerik.Web.UI.ToolTipRelativeDisplay.BrowserWindow
            .Animation = Telerik.Web.UI.ToolTipAnimation.Fade
            .HideDelay = 2500
            If (Not IsSuccess) Then
                .HideEvent = Telerik.Web.UI.ToolTipHideEvent.ManualClose
                .Width = Unit.Pixel(200)
                .Height = Unit.Pixel(100)
                message = "&nbsp;<br><br><br><br>" + message
            Else
                .HideEvent = Telerik.Web.UI.ToolTipHideEvent.ManualClose
                .Width = Unit.Pixel(170)
                .Height = Unit.Pixel(60)
                message = "&nbsp;<br><br><br>&nbsp&nbsp;&nbsp;&nbsp;" + message

            End If

            .Show()
            .RenderInPageRoot = True
        End With
        Dim lb As New Label()
        lb.Text = message
        popupControl.Controls.Add(lb)
    End Sub
#Region "List Off Job for the texbox user controll"
    ''' <summary>
    ''' Reloads one tab's job grid with the ten latest jobs for the current role ID. An unknown type
    ''' code leaves every grid unchanged.
    ''' </summary>
    Private Sub RebindIMSJob(ByVal UpdateType As String)

        Select Case UpdateType
            Case "E"
                Me.grdEODIMSJob.DataSource = GetIMSJobInfo(Me.txtRoleID.Text, "E")
                Me.grdEODIMSJob.DataBind()
            Case "I"
                Me.grdINCIMSJob.DataSource = GetIMSJobInfo(Me.txtRoleID.Text, "I")
                Me.grdINCIMSJob.DataBind()
            Case "X"
                Me.grdEXCIMSJob.DataSource = GetIMSJobInfo(Me.txtRoleID.Text, "X")
                Me.grdEXCIMSJob.DataBind()
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Refreshes the EOD SQL preview as the criteria text changes. No extra condition is passed, so
    ''' the preview shows the query as it would run.
    ''' </summary>
    Private Sub mlEODCustomCriteria_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mlEODCustomCriteria.TextChanged
        Me.lblSQLValueEOD.Text = BuildQuery("EOD")

    End Sub

    Private Sub mlExcCustomCriteria_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mlExcCustomCriteria.TextChanged
        Me.lblSQLSourceValueExc.Text = BuildQuery("EXC")

    End Sub

    Private Sub mlIncCustomCriteria_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mlIncCustomCriteria.TextChanged
        Me.lblSQLSourceValueInc.Text = BuildQuery("INC")

    End Sub

    ''' <summary>
    ''' Deletes the role's entire EOD job history, then rebinds the grid so the empty result shows
    ''' right away.
    ''' </summary>
    Private Sub butDeleteJobEOD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDeleteJobEOD.Click
        DeleteIMSJobsPerRole(Me.txtRoleID.Text, "E")
        RebindIMSJob("E")
    End Sub
    Private Sub butDeleteJobEXC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDeleteJobEXC.Click
        DeleteIMSJobsPerRole(Me.txtRoleID.Text, "X")
        RebindIMSJob("X")
    End Sub

    Private Sub butDeleteJobINC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDeleteJobINC.Click
        DeleteIMSJobsPerRole(Me.txtRoleID.Text, "I")
        RebindIMSJob("I")
    End Sub

    ''' <summary>
    ''' Refresh only rebinds, so jobs that finished since the page loaded appear without leaving the
    ''' role.
    ''' </summary>
    Private Sub butRefreshEOD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRefreshEOD.Click
        RebindIMSJob("E")
    End Sub

    Private Sub butRefreshEXC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRefreshEXC.Click
        RebindIMSJob("X")
    End Sub

    Private Sub butRefreshINC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRefreshINC.Click
        RebindIMSJob("I")
    End Sub
End Class
