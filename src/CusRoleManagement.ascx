<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.CusRoleManagement" %>
<h2>Customer roles</h2>
<asp:MultiView ID="RoleMultiView" runat="server" ActiveViewIndex="0">

  <asp:View ID="CusSearchView" runat="server">
    <h3>Find an SSO customer</h3>
    <p><asp:Label ID="lblSearchExample" runat="server" Text="Each field matches any part of the value, e.g. user name &quot;smi&quot; finds &quot;jsmith&quot;." /></p>
    <table>
      <tr><td><asp:Label ID="lblCusSearchId" runat="server" AssociatedControlID="txtCusSearchId" Text="Vendor customer Id" /></td>
          <td><asp:TextBox ID="txtCusSearchId" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblUserName" runat="server" AssociatedControlID="txtUserName" Text="UserName" /></td>
          <td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblCusSearchName" runat="server" AssociatedControlID="txtCusSearchName" Text="Search name" /></td>
          <td><asp:TextBox ID="txtCusSearchName" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblName" runat="server" AssociatedControlID="txtName" Text="Name" Visible="false" /></td>
          <td><asp:TextBox ID="txtName" runat="server" Visible="false" /></td></tr>
      <tr><td><asp:Label ID="lblCusPhoneEmail" runat="server" AssociatedControlID="txtCusPhoneEmail" Text="Email" /></td>
          <td><asp:TextBox ID="txtCusPhoneEmail" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblRoleId" runat="server" AssociatedControlID="cboRoleId" Text="Role" /></td>
          <td><asp:DropDownList ID="cboRoleId" runat="server" DataTextField="RoleDescription" DataValueField="RoleId" /></td></tr>
      <tr><td></td>
          <td><asp:CheckBox ID="chkManualOverride" runat="server" Text="Manual override" />
              <asp:CheckBox ID="chkDisabled" runat="server" Text="Disabled" />
              <asp:CheckBox ID="chkTOPn" runat="server" /></td></tr>
    </table>
    <p>
      <asp:Button ID="btnGo" runat="server" Text="Search" />
      <asp:Button ID="btnCusSearchCancel" runat="server" Text="Cancel" Visible="false" />
    </p>
    <asp:GridView ID="grdSSOSearchList" runat="server" AutoGenerateColumns="false" CellPadding="3">
      <Columns>
        <asp:CommandField ShowSelectButton="true" />
        <asp:BoundField DataField="VendorCustomerId" HtmlEncode="False" HeaderText="Vendor customer Id" />
        <asp:BoundField DataField="userName" HeaderText="User name" />
        <asp:BoundField DataField="Email" HeaderText="E-mail" />
        <asp:BoundField DataField="SearchName" HtmlEncode="False" HeaderText="Search name" />
      </Columns>
    </asp:GridView>
    <asp:GridView ID="grdTIMSSSearchList" runat="server" AutoGenerateColumns="true" AutoGenerateSelectButton="true" CellPadding="3" Visible="false" />
  </asp:View>

  <asp:View ID="CusRoleMngt" runat="server">
    <h3>Roles of the customer</h3>
    <table>
      <tr><td><asp:Label ID="lblCustomerId" runat="server" AssociatedControlID="txtCustomerId" Text="Vendor customer Id" /></td>
          <td><asp:TextBox ID="txtCustomerId" runat="server" ReadOnly="true" /></td></tr>
      <tr><td>Search name</td>
          <td><asp:Label ID="lblSearchName" runat="server" /></td></tr>
    </table>
    <asp:GridView ID="grdCusRole" runat="server" AutoGenerateColumns="false" CellPadding="3" EmptyDataText="The customer has no roles.">
      <Columns>
        <asp:BoundField DataField="RoleId" HeaderText="Role Id" />
        <asp:BoundField DataField="RoleDescription" HeaderText="Description" />
        <asp:TemplateField HeaderText="Manual override">
          <ItemTemplate>
            <asp:CheckBox ID="chkRowManualOverride" runat="server" Checked='<%# Convert.ToBoolean(Eval("ManualOverride")) %>' ToolTip='<%# Eval("RoleId") %>' AutoPostBack="true" OnCheckedChanged="SetManualOverride" />
          </ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField HeaderText="Disabled">
          <ItemTemplate>
            <asp:CheckBox ID="chkRowDisabled" runat="server" Checked='<%# Convert.ToBoolean(Eval("Disabled")) %>' ToolTip='<%# Eval("RoleId") %>' AutoPostBack="true" OnCheckedChanged="SetDisabled" />
          </ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField>
          <ItemTemplate>
            <asp:Button ID="btnRemove" runat="server" Text="Remove" CommandArgument='<%# Eval("RoleId") %>' OnClick="DeleteCustomerRole" />
          </ItemTemplate>
        </asp:TemplateField>
      </Columns>
    </asp:GridView>
    <asp:CheckBox ID="chkOverride" runat="server" Visible="false" />
    <asp:CheckBox ID="chkRoleDisabled" runat="server" Visible="false" />
    <p>
      <asp:Label ID="lblAvailableRole" runat="server" AssociatedControlID="cboAvailableRoles" Text="Available roles" />
      <asp:DropDownList ID="cboAvailableRoles" runat="server" DataTextField="RoleDescription" DataValueField="RoleId" />
      <asp:Button ID="btnAssign" runat="server" Text="Assign" />
    </p>
    <p><asp:Button ID="btnCancel" runat="server" Text="Back to search" /></p>
  </asp:View>

</asp:MultiView>
