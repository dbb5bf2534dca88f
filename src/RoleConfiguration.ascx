<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.RoleConfiguration" %>
<h2>Roles</h2>
<asp:Panel ID="PnlRoleConfig" runat="server">
  <p>
    <asp:Button ID="btnNew" runat="server" Text="New" />
    <asp:Button ID="btnSearch" runat="server" Text="Search" />
    <asp:Button ID="btnSave" runat="server" Text="Save" />
    <asp:Button ID="btnDelete" runat="server" Text="Delete" />
    Mode: <asp:Label ID="lblMode" runat="server" />
  </p>
  <table>
    <tr><td><asp:Label ID="lblRoleID" runat="server" AssociatedControlID="txtRoleID" Text="Role Id" /></td>
        <td><asp:TextBox ID="txtRoleID" runat="server" MaxLength="50" /></td></tr>
    <tr><td>Description</td>
        <td><asp:TextBox ID="txtRoleDescr" runat="server" Columns="60" /></td></tr>
    <tr><td></td>
        <td><asp:CheckBox ID="chkIsActive" runat="server" Text="Active" Checked="true" />
            <asp:CheckBox ID="chkIsWebEnabled" runat="server" Text="Web enabled" Checked="true" /></td></tr>
    <tr><td><asp:Label ID="lblRoleTable" runat="server" AssociatedControlID="cboRoleTable" Text="Role table" /></td>
        <td><asp:DropDownList ID="cboRoleTable" runat="server" AutoPostBack="true" DataTextField="table_name" DataValueField="table_name" /></td></tr>
    <tr><td colspan="2"><asp:Label ID="lblcolTemplete" runat="server" Text="Customer key columns" Font-Bold="true" /></td></tr>
    <tr><td><asp:Label ID="lbCusColID" runat="server" AssociatedControlID="cbocolumnList" Text="Customer Id column" /></td>
        <td><asp:DropDownList ID="cbocolumnList" runat="server" DataTextField="column_name" DataValueField="column_name" /></td></tr>
    <tr><td><asp:Label ID="lblSubID" runat="server" AssociatedControlID="cboSubIDColumn" Text="Sub-customer Id column" Visible="false" /></td>
        <td><asp:DropDownList ID="cboSubIDColumn" runat="server" DataTextField="column_name" DataValueField="column_name" Visible="false" /></td></tr>
    <tr><td><asp:Label ID="lblCusLevel" runat="server" AssociatedControlID="cboCusLevel" Text="Access level type" /></td>
        <td><asp:DropDownList ID="cboCusLevel" runat="server">
              <asp:ListItem Value="0" Text="0" />
              <asp:ListItem Value="1" Text="1" />
              <asp:ListItem Value="2" Text="2" />
            </asp:DropDownList></td></tr>
    <tr><td><asp:Label ID="lblRoleStartTime" runat="server" AssociatedControlID="radStartDate" Text="Role start time" /></td>
        <td><telerik:RadDateTimePicker ID="radStartDate" runat="server" /></td></tr>
  </table>
  <asp:TextBox ID="txtRoleTable" runat="server" Visible="false" />
  <asp:TextBox ID="txtCusColID" runat="server" Visible="false" />
  <asp:TextBox ID="txtStartDate" runat="server" Visible="false" />
  <asp:DropDownList ID="cboStartHours" runat="server" Visible="false"></asp:DropDownList>
  <asp:DropDownList ID="cboStartMinutes" runat="server" Visible="false"></asp:DropDownList>
  <p>
    <asp:Button ID="btnEOD" runat="server" Text="End of day" />
    <asp:Button ID="btnInclusion" runat="server" Text="Inclusion" />
    <asp:Button ID="btnExclusion" runat="server" Text="Exclusion" />
  </p>
</asp:Panel>
<asp:MultiView ID="MultiView1" runat="server" ActiveViewIndex="3">
  <asp:View ID="View1" runat="server">
    <h3><asp:Label ID="lblEOD" runat="server" Text="End of day" /></h3>
    <table>
      <tr><td></td>
          <td><asp:CheckBox ID="chkEODIsActive" runat="server" Text="Active" Checked="true" /></td></tr>
      <tr><td style="vertical-align: top"><asp:Label ID="lblEODCustomCriteria" runat="server" AssociatedControlID="mlEODCustomCriteria" Text="Criteria (SQL where clause)" /></td>
          <td><asp:TextBox ID="mlEODCustomCriteria" runat="server" TextMode="MultiLine" Columns="70" Rows="5" AutoPostBack="true" /></td></tr>
      <tr><td>Query</td>
          <td><asp:Label ID="lblSQLValueEOD" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblEODScheuduleEvery" runat="server" AssociatedControlID="txtEODScheduleEvery" Text="Run every" /></td>
          <td><asp:TextBox ID="txtEODScheduleEvery" runat="server" Columns="6" />
              <asp:DropDownList ID="cboEODEvery" runat="server">
                <asp:ListItem Value="1" Text="Minutes" />
                <asp:ListItem Value="60" Text="Hours" />
                <asp:ListItem Value="1440" Text="Days" />
              </asp:DropDownList></td></tr>
    </table>
    <p>
      <asp:Button ID="btnEODCheckQuery" runat="server" Text="Check query" />
      <asp:Button ID="btnEODSave" runat="server" Text="Save role" />
    </p>
    <asp:TextBox ID="txtEODErrorBox" runat="server" TextMode="MultiLine" ReadOnly="true" Visible="false" />
    <h4>Last jobs</h4>
    <asp:GridView ID="grdEODIMSJob" runat="server" AutoGenerateColumns="true" CellPadding="3" EmptyDataText="No jobs." />
    <p>
      <asp:Button ID="butRefreshEOD" runat="server" Text="Refresh jobs" />
      <asp:Button ID="butDeleteJobEOD" runat="server" Text="Delete jobs" />
    </p>
  </asp:View>
  <asp:View ID="View2" runat="server">
    <h3><asp:Label ID="lblInclusion" runat="server" Text="Inclusion" /></h3>
    <table>
      <tr><td></td>
          <td><asp:CheckBox ID="chkIncIsActive" runat="server" Text="Active" Checked="true" /></td></tr>
      <tr><td style="vertical-align: top"><asp:Label ID="lblIncCustomCriteria" runat="server" AssociatedControlID="mlIncCustomCriteria" Text="Criteria (SQL where clause)" /></td>
          <td><asp:TextBox ID="mlIncCustomCriteria" runat="server" TextMode="MultiLine" Columns="70" Rows="5" AutoPostBack="true" /></td></tr>
      <tr><td>Query</td>
          <td><asp:Label ID="lblSQLSourceValueInc" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblIncScheuduleEvery" runat="server" AssociatedControlID="txtIncScheduleEvery" Text="Run every" /></td>
          <td><asp:TextBox ID="txtIncScheduleEvery" runat="server" Columns="6" />
              <asp:DropDownList ID="cboIncEvery" runat="server">
                <asp:ListItem Value="1" Text="Minutes" />
                <asp:ListItem Value="60" Text="Hours" />
                <asp:ListItem Value="1440" Text="Days" />
              </asp:DropDownList></td></tr>
    </table>
    <p>
      <asp:Button ID="btnIncCheckQuery" runat="server" Text="Check query" />
      <asp:Button ID="btnINCSave" runat="server" Text="Save role" />
    </p>
    <asp:TextBox ID="txtINCErrorBox" runat="server" TextMode="MultiLine" ReadOnly="true" Visible="false" />
    <h4>Last jobs</h4>
    <asp:GridView ID="grdINCIMSJob" runat="server" AutoGenerateColumns="true" CellPadding="3" EmptyDataText="No jobs." />
    <p>
      <asp:Button ID="butRefreshINC" runat="server" Text="Refresh jobs" />
      <asp:Button ID="butDeleteJobINC" runat="server" Text="Delete jobs" />
    </p>
  </asp:View>
  <asp:View ID="View3" runat="server">
    <h3><asp:Label ID="lblExclusion" runat="server" Text="Exclusion" /></h3>
    <table>
      <tr><td></td>
          <td><asp:CheckBox ID="chkExcIsActive" runat="server" Text="Active" Checked="true" /></td></tr>
      <tr><td style="vertical-align: top"><asp:Label ID="lblExcCustomCriteria" runat="server" AssociatedControlID="mlExcCustomCriteria" Text="Criteria (SQL where clause)" /></td>
          <td><asp:TextBox ID="mlExcCustomCriteria" runat="server" TextMode="MultiLine" Columns="70" Rows="5" AutoPostBack="true" /></td></tr>
      <tr><td>Query</td>
          <td><asp:Label ID="lblSQLSourceValueExc" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblExcScheuduleEvery" runat="server" AssociatedControlID="txtExcScheduleEvery" Text="Run every" /></td>
          <td><asp:TextBox ID="txtExcScheduleEvery" runat="server" Columns="6" />
              <asp:DropDownList ID="cboExcEvery" runat="server">
                <asp:ListItem Value="1" Text="Minutes" />
                <asp:ListItem Value="60" Text="Hours" />
                <asp:ListItem Value="1440" Text="Days" />
              </asp:DropDownList></td></tr>
    </table>
    <p>
      <asp:Button ID="btnExcCheckQuery" runat="server" Text="Check query" />
      <asp:Button ID="btnEXCSave" runat="server" Text="Save role" />
    </p>
    <asp:TextBox ID="txtEXCErrorBox" runat="server" TextMode="MultiLine" ReadOnly="true" Visible="false" />
    <h4>Last jobs</h4>
    <asp:GridView ID="grdEXCIMSJob" runat="server" AutoGenerateColumns="true" CellPadding="3" EmptyDataText="No jobs." />
    <p>
      <asp:Button ID="butRefreshEXC" runat="server" Text="Refresh jobs" />
      <asp:Button ID="butDeleteJobEXC" runat="server" Text="Delete jobs" />
    </p>
  </asp:View>
  <asp:View ID="View4" runat="server">
    <h3>Search roles</h3>
    <table>
      <tr><td>Role Id starts with</td>
          <td><asp:TextBox ID="txtRoleIdSearch" runat="server" /></td></tr>
      <tr><td>Description starts with</td>
          <td><asp:TextBox ID="txtRoleDescrSearch" runat="server" /></td></tr>
    </table>
    <p>
      <asp:Button ID="btnQueryRole1" runat="server" Text="Search" />
      <asp:Button ID="btnNew2" runat="server" Text="New role" />
      <asp:Button ID="btnCancelSearch" runat="server" Text="Cancel" />
    </p>
    <asp:GridView ID="grdIMSRoleList" runat="server" AutoGenerateColumns="false" CellPadding="3">
      <SelectedRowStyle BackColor="LightSkyBlue" />
      <Columns>
        <asp:CommandField ShowSelectButton="true" />
        <asp:BoundField DataField="RoleId" HtmlEncode="False" HeaderText="Role Id" />
        <asp:BoundField DataField="RoleDescription" HtmlEncode="False" HeaderText="Description" />
        <asp:BoundField DataField="IsActive" HtmlEncode="False" HeaderText="Active" />
        <asp:BoundField DataField="RoleTableSource" HtmlEncode="False" HeaderText="Role table" />
        <asp:BoundField DataField="CustomerID" HtmlEncode="False" HeaderText="Customer key" />
        <asp:BoundField DataField="AccessLevelType" HtmlEncode="False" HeaderText="Access level type" />
        <asp:BoundField DataField="AccessLevel1Criteria" HeaderText="Level 1 criteria" />
        <asp:BoundField DataField="AccessLevel2Criteria" HeaderText="Level 2 criteria" />
        <asp:BoundField DataField="RoleStartTime" HtmlEncode="False" HeaderText="Start time" />
        <asp:BoundField DataField="IsWebEnabled" HtmlEncode="False" HeaderText="Web enabled" />
      </Columns>
    </asp:GridView>
  </asp:View>
</asp:MultiView>
