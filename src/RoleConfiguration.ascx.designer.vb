Option Strict On
Option Explicit On


Partial Public Class RoleConfiguration
    
    '''<summary>
    '''lblRoleID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRoleID As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblRoleTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRoleTable As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lbCusColID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbCusColID As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblCusLevel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCusLevel As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblMode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblMode As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblRoleStartTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRoleStartTime As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''PnlRoleConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PnlRoleConfig As Global.System.Web.UI.WebControls.Panel
    
    '''<summary>
    '''MultiView1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MultiView1 As Global.System.Web.UI.WebControls.MultiView
    
    '''<summary>
    '''View1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents View1 As Global.System.Web.UI.WebControls.View
    
    '''<summary>
    '''View2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents View2 As Global.System.Web.UI.WebControls.View
    
    '''<summary>
    '''btnEOD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnEOD As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnInclusion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnInclusion As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnExclusion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnExclusion As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''lnkCustomerList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkCustomerList As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lnkVendor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkVendor As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lnkManager control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkManager As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''btnNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnNew As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''txtRoleID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRoleID As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtRoleDescr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRoleDescr As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtRoleTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRoleTable As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtCusColID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCusColID As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''chkIsActive control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIsActive As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''chkIsWebEnabled control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIsWebEnabled As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''lblcolTemplete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblcolTemplete As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''cboCusLevel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboCusLevel As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''txtStartDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtStartDate As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''cboStartHours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboStartHours As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''cboStartMinutes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboStartMinutes As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''cboRoleTable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRoleTable As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''cbocolumnList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cbocolumnList As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''lblSubID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSubID As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''cboSubIDColumn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboSubIDColumn As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''lblEODCustomCriteria control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblEODCustomCriteria As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblEODScheuduleEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblEODScheuduleEvery As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''chkEODIsActive control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEODIsActive As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''mlEODCustomCriteria control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mlEODCustomCriteria As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtEODScheduleEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEODScheduleEvery As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''cboEODEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboEODEvery As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''btnEODCheckQuery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnEODCheckQuery As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnEODSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnEODSave As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''txtEODErrorBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEODErrorBox As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''grdEODIMSJob control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdEODIMSJob As Global.System.Web.UI.WebControls.GridView
    
    '''<summary>
    '''lblEOD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblEOD As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblIncCustomCriteria control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblIncCustomCriteria As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblIncScheuduleEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblIncScheuduleEvery As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''chkIncIsActive control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIncIsActive As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''mlIncCustomCriteria control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mlIncCustomCriteria As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtIncScheduleEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIncScheduleEvery As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''cboIncEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboIncEvery As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''btnIncCheckQuery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnIncCheckQuery As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnINCSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnINCSave As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''txtINCErrorBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtINCErrorBox As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''grdINCIMSJob control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdINCIMSJob As Global.System.Web.UI.WebControls.GridView
    
    '''<summary>
    '''lblInclusion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblInclusion As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblExcCustomCriteria control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblExcCustomCriteria As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblExcScheuduleEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblExcScheuduleEvery As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''chkExcIsActive control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkExcIsActive As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''mlExcCustomCriteria control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mlExcCustomCriteria As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtExcScheduleEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtExcScheduleEvery As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''cboExcEvery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboExcEvery As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''btnExcCheckQuery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnExcCheckQuery As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnEXCSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnEXCSave As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''txtEXCErrorBox control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEXCErrorBox As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''grdEXCIMSJob control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdEXCIMSJob As Global.System.Web.UI.WebControls.GridView
    
    '''<summary>
    '''btnCancelSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancelSearch As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''btnQueryRole1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnQueryRole1 As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''grdIMSRoleList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdIMSRoleList As Global.System.Web.UI.WebControls.GridView
    
    '''<summary>
    '''txtRoleIdSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRoleIdSearch As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''txtRoleDescrSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRoleDescrSearch As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''btnNew2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnNew2 As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''lblExclusion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblExclusion As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''radStartDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents radStartDate As Global.Telerik.Web.UI.RadDateTimePicker
    
    '''<summary>
    '''lblSQLValueEOD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSQLValueEOD As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblSQLSourceValueExc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSQLSourceValueExc As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblSQLSourceValueInc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSQLSourceValueInc As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''butDeleteJobEOD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butDeleteJobEOD As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''butDeleteJobINC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butDeleteJobINC As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''butDeleteJobEXC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butDeleteJobEXC As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''butRefreshEOD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butRefreshEOD As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''butRefreshINC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butRefreshINC As Global.System.Web.UI.WebControls.Button
    
    '''<summary>
    '''butRefreshEXC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents butRefreshEXC As Global.System.Web.UI.WebControls.Button
End Class
