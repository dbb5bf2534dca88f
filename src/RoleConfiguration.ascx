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
        <td><asp:DropDownList ID="cboCusLevel" runat="server" DataValueField="AccessLevelType">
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
  <asp:DropDownList ID="cboStartHours" runat="server" Visible="false"><asp:ListItem Value="0" Text="00" /><asp:ListItem Value="1" Text="01" /><asp:ListItem Value="2" Text="02" /><asp:ListItem Value="3" Text="03" /><asp:ListItem Value="4" Text="04" /><asp:ListItem Value="5" Text="05" /><asp:ListItem Value="6" Text="06" /><asp:ListItem Value="7" Text="07" /><asp:ListItem Value="8" Text="08" /><asp:ListItem Value="9" Text="09" /><asp:ListItem Value="10" Text="10" /><asp:ListItem Value="11" Text="11" /><asp:ListItem Value="12" Text="12" /><asp:ListItem Value="13" Text="13" /><asp:ListItem Value="14" Text="14" /><asp:ListItem Value="15" Text="15" /><asp:ListItem Value="16" Text="16" /><asp:ListItem Value="17" Text="17" /><asp:ListItem Value="18" Text="18" /><asp:ListItem Value="19" Text="19" /><asp:ListItem Value="20" Text="20" /><asp:ListItem Value="21" Text="21" /><asp:ListItem Value="22" Text="22" /><asp:ListItem Value="23" Text="23" /></asp:DropDownList>
  <asp:DropDownList ID="cboStartMinutes" runat="server" Visible="false"><asp:ListItem Value="0" Text="00" /><asp:ListItem Value="1" Text="01" /><asp:ListItem Value="2" Text="02" /><asp:ListItem Value="3" Text="03" /><asp:ListItem Value="4" Text="04" /><asp:ListItem Value="5" Text="05" /><asp:ListItem Value="6" Text="06" /><asp:ListItem Value="7" Text="07" /><asp:ListItem Value="8" Text="08" /><asp:ListItem Value="9" Text="09" /><asp:ListItem Value="10" Text="10" /><asp:ListItem Value="11" Text="11" /><asp:ListItem Value="12" Text="12" /><asp:ListItem Value="13" Text="13" /><asp:ListItem Value="14" Text="14" /><asp:ListItem Value="15" Text="15" /><asp:ListItem Value="16" Text="16" /><asp:ListItem Value="17" Text="17" /><asp:ListItem Value="18" Text="18" /><asp:ListItem Value="19" Text="19" /><asp:ListItem Value="20" Text="20" /><asp:ListItem Value="21" Text="21" /><asp:ListItem Value="22" Text="22" /><asp:ListItem Value="23" Text="23" /><asp:ListItem Value="24" Text="24" /><asp:ListItem Value="25" Text="25" /><asp:ListItem Value="26" Text="26" /><asp:ListItem Value="27" Text="27" /><asp:ListItem Value="28" Text="28" /><asp:ListItem Value="29" Text="29" /><asp:ListItem Value="30" Text="30" /><asp:ListItem Value="31" Text="31" /><asp:ListItem Value="32" Text="32" /><asp:ListItem Value="33" Text="33" /><asp:ListItem Value="34" Text="34" /><asp:ListItem Value="35" Text="35" /><asp:ListItem Value="36" Text="36" /><asp:ListItem Value="37" Text="37" /><asp:ListItem Value="38" Text="38" /><asp:ListItem Value="39" Text="39" /><asp:ListItem Value="40" Text="40" /><asp:ListItem Value="41" Text="41" /><asp:ListItem Value="42" Text="42" /><asp:ListItem Value="43" Text="43" /><asp:ListItem Value="44" Text="44" /><asp:ListItem Value="45" Text="45" /><asp:ListItem Value="46" Text="46" /><asp:ListItem Value="47" Text="47" /><asp:ListItem Value="48" Text="48" /><asp:ListItem Value="49" Text="49" /><asp:ListItem Value="50" Text="50" /><asp:ListItem Value="51" Text="51" /><asp:ListItem Value="52" Text="52" /><asp:ListItem Value="53" Text="53" /><asp:ListItem Value="54" Text="54" /><asp:ListItem Value="55" Text="55" /><asp:ListItem Value="56" Text="56" /><asp:ListItem Value="57" Text="57" /><asp:ListItem Value="58" Text="58" /><asp:ListItem Value="59" Text="59" /></asp:DropDownList>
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
        <asp:BoundField DataField="RoleId" HeaderText="Role Id" />
        <asp:BoundField DataField="RoleDescription" HeaderText="Description" />
        <asp:BoundField DataField="IsActive" HeaderText="Active" />
        <asp:BoundField DataField="RoleTableSource" HeaderText="Role table" />
        <asp:BoundField DataField="CustomerID" HeaderText="Customer key" />
        <asp:BoundField DataField="AccessLevelType" HeaderText="Access level type" />
        <asp:BoundField DataField="AccessLevel1Criteria" HeaderText="Level 1 criteria" />
        <asp:BoundField DataField="AccessLevel2Criteria" HeaderText="Level 2 criteria" />
        <asp:BoundField DataField="RoleStartTime" HeaderText="Start time" />
        <asp:BoundField DataField="IsWebEnabled" HeaderText="Web enabled" />
      </Columns>
    </asp:GridView>
  </asp:View>
</asp:MultiView>
