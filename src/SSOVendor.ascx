<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.SSOVendor" %>
<asp:MultiView ID="MultiView1" runat="server" ActiveViewIndex="0">

  <asp:View ID="View1" runat="server">
    <h2>Vendors</h2>
    <table>
      <tr>
        <td><asp:Label ID="lblSearchVendor" runat="server" AssociatedControlID="txtSearchVendor" Text="Search name / user name" /></td>
        <td><asp:TextBox ID="txtSearchVendor" runat="server" /></td>
        <td><asp:Button ID="btnImgBtnGo" runat="server" Text="Go" /></td>
      </tr>
      <tr>
        <td><asp:Label ID="lblUserName" runat="server" AssociatedControlID="cboUserName" Text="User name" /></td>
        <td><asp:DropDownList ID="cboUserName" runat="server" DataTextField="username" DataValueField="username" /></td>
        <td></td>
      </tr>
      <tr>
        <td><asp:Label ID="lblVendorName" runat="server" AssociatedControlID="cboVendorName" Text="Vendor name" /></td>
        <td><asp:DropDownList ID="cboVendorName" runat="server" DataTextField="name" DataValueField="name" /></td>
        <td></td>
      </tr>
    </table>
    <p>
      <asp:Button ID="Button1" runat="server" Text="Refresh" />
      <asp:Button ID="btnImgNew" runat="server" Text="New" />
      <asp:Button ID="btnImgEdit" runat="server" Text="Edit selected" />
      <asp:Button ID="btnImgDelete" runat="server" Text="Delete selected" />
      <asp:Button ID="btnImgExport" runat="server" Text="Export to Excel" />
      <asp:RadioButton ID="rbSelect" runat="server" Visible="false" />
    </p>
    <asp:GridView ID="grdVendorList" runat="server" AutoGenerateColumns="false" CellPadding="3"
        EmptyDataText="No vendors found.">
      <SelectedRowStyle BackColor="LightSkyBlue" />
      <Columns>
        <asp:ButtonField CommandName="View" Text="View" />
        <asp:ButtonField CommandName="EditRec" Text="Edit" />
        <asp:TemplateField>
          <ItemTemplate>
            <asp:LinkButton ID="lnkSelectRec" runat="server" CommandName="SelectRec" CommandArgument='<%# Container.DisplayIndex %>' Text="Select" />
            <asp:LinkButton ID="lnkEmail" runat="server" CommandName="Email" CommandArgument='<%# Container.DisplayIndex %>' Text="E-mail" />
          </ItemTemplate>
        </asp:TemplateField>
        <asp:BoundField DataField="Id" HeaderText="Id" />
        <asp:BoundField DataField="Identifier" HeaderText="Identifier" />
        <asp:BoundField DataField="Name" HtmlEncode="False" HeaderText="Name" />
        <asp:BoundField DataField="UserName" HtmlEncode="False" HeaderText="User name" />
        <asp:BoundField DataField="EmailAddress" HeaderText="E-mail address" />
        <asp:BoundField DataField="LicenseStartDate" HeaderText="License start" />
        <asp:BoundField DataField="LicenseEndDate" HeaderText="License end" />
        <asp:BoundField DataField="IsAdminVendor" HeaderText="Administrator" />
      </Columns>
    </asp:GridView>
  </asp:View>

  <asp:View ID="View2" runat="server">
    <h2>Vendor</h2>
    <table>
      <tr><td><asp:Label ID="lblViewName" runat="server" Text="Name" /></td>
          <td><asp:TextBox ID="txtViewName" runat="server" ReadOnly="true" Columns="50" /></td></tr>
      <tr><td><asp:Label ID="lblViewIdentifier" runat="server" Text="Identifier" /></td>
          <td><asp:TextBox ID="txtViewIdentifier" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewUserName" runat="server" Text="User name" /></td>
          <td><asp:TextBox ID="txtViewUserName" runat="server" ReadOnly="true" Columns="50" /></td></tr>
      <tr><td><asp:Label ID="lblViewPassword" runat="server" Text="Id" /></td>
          <td><asp:TextBox ID="txtViewPassword" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewLicenseKey" runat="server" Text="License key" /></td>
          <td><asp:TextBox ID="txtViewLicenseKey" runat="server" ReadOnly="true" Columns="50" /></td></tr>
      <tr><td><asp:Label ID="lblViewLicenseStartDate" runat="server" Text="License start date" /></td>
          <td><asp:TextBox ID="txtViewLicenseStartDate" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewLicenseEndDate" runat="server" Text="License end date" /></td>
          <td><asp:TextBox ID="txtViewLicenseEndDate" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewLoginRedirectURL" runat="server" Text="Login redirect URL" /></td>
          <td><asp:TextBox ID="txtViewLoginRedirectURL" runat="server" ReadOnly="true" Columns="60" /></td></tr>
      <tr><td><asp:Label ID="lblViewKillSessionURL" runat="server" Text="Kill session URL" /></td>
          <td><asp:TextBox ID="txtViewKillSessionURL" runat="server" ReadOnly="true" Columns="60" /></td></tr>
      <tr><td><asp:Label ID="lblViewEnableKillSessionURL" runat="server" Text="Kill session URL enabled" /></td>
          <td><asp:TextBox ID="txtViewEnableKillSessionURL" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewAddedBy" runat="server" Text="Added by" /></td>
          <td><asp:TextBox ID="txtViewAddedBy" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewAddedDate" runat="server" Text="Added on" /></td>
          <td><asp:TextBox ID="txtViewAddedDate" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewEditedBy" runat="server" Text="Edited by" /></td>
          <td><asp:TextBox ID="txtViewEditedBy" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewEditedDate" runat="server" Text="Edited on" /></td>
          <td><asp:TextBox ID="txtViewEditedDate" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewIsTIMSSVendor" runat="server" Text="TIMSS vendor" /></td>
          <td><asp:TextBox ID="txtViewIsTIMSSVendor" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewIsAdministrator" runat="server" Text="Administrator" /></td>
          <td><asp:TextBox ID="txtViewIsAdministrator" runat="server" ReadOnly="true" /></td></tr>
      <tr><td><asp:Label ID="lblViewEmailAddress" runat="server" Text="E-mail address" /></td>
          <td><asp:TextBox ID="txtViewEmailAddress" runat="server" ReadOnly="true" Columns="50" /></td></tr>
    </table>
    <p><asp:Button ID="btnViewOk" runat="server" Text="OK" /></p>
  </asp:View>

  <asp:View ID="View3" runat="server">
    <h2><asp:Label ID="lblVendorTitle" runat="server" /></h2>
    <asp:TextBox ID="txtId" runat="server" Visible="false" />
    <asp:TextBox ID="txtEditIndex" runat="server" Visible="false" />
    <asp:TextBox ID="txtEdited" runat="server" Visible="false" />
    <table>
      <tr><td><asp:Label ID="lblInsertName" runat="server" Text="Name" /></td>
          <td><asp:TextBox ID="txtName" runat="server" Columns="50" /><asp:Label ID="lblEditName" runat="server" /></td></tr>
      <tr><td><asp:Label ID="lblIdentifier" runat="server" Text="Identifier" /></td>
          <td><asp:TextBox ID="txtIdentifier" runat="server" /></td></tr>
      <tr><td>User name</td>
          <td><asp:TextBox ID="txtEditUserName" runat="server" Columns="50" /></td></tr>
      <tr><td>Key length</td>
          <td><asp:RadioButtonList ID="rbBitEncrypt" runat="server" RepeatDirection="Horizontal">
                <asp:ListItem Value="16" Text="128-bit" Selected="True" />
                <asp:ListItem Value="32" Text="256-bit" />
              </asp:RadioButtonList></td></tr>
      <tr><td>Password</td>
          <td><asp:TextBox ID="txtEditPassword" runat="server" Columns="70" />
              <asp:Button ID="btnNewPassword" runat="server" Text="New password" /></td></tr>
      <tr><td>Block</td>
          <td><asp:TextBox ID="txtEditBlock" runat="server" Columns="70" />
              <asp:Button ID="btnNewBlock" runat="server" Text="New block" /></td></tr>
      <tr><td>License start date</td>
          <td><asp:TextBox ID="txtEditStartDate" runat="server" />
              <asp:Button ID="btnStartDate" runat="server" Text="Calendar" />
              <asp:HyperLink ID="lnkStartDate" runat="server" Visible="false" /></td></tr>
      <tr><td>License end date</td>
          <td><asp:TextBox ID="txtEditEndDate" runat="server" />
              <asp:Button ID="btnEndDate" runat="server" Text="Calendar" />
              <asp:HyperLink ID="lnkEndDate" runat="server" Visible="false" /></td></tr>
      <tr><td></td>
          <td><asp:Calendar ID="Calendar1" runat="server" Visible="false" /></td></tr>
      <tr><td>License key</td>
          <td><asp:TextBox ID="txtEditLicenseKey" runat="server" Columns="50" /></td></tr>
      <tr><td>Login redirect URL</td>
          <td><asp:TextBox ID="txtEditLoginRedirectURL" runat="server" Columns="60" /></td></tr>
      <tr><td>Kill session URL</td>
          <td><asp:TextBox ID="txtEditKillSessionURL" runat="server" Columns="60" /></td></tr>
      <tr><td></td>
          <td><asp:CheckBox ID="chkEnableKillSessionURL" runat="server" Text="Kill session URL enabled" /></td></tr>
      <tr><td></td>
          <td><asp:CheckBox ID="chkIsAdministrator" runat="server" Text="Administrator" /></td></tr>
      <tr><td>E-mail address</td>
          <td><asp:TextBox ID="txtEditEmailAddress" runat="server" Columns="50" /></td></tr>
    </table>
    <asp:Panel ID="pnlWebService" runat="server" GroupingText="Web services">
      <table>
        <tr>
          <td>Available<br />
            <asp:ListBox ID="lstAvailableServices" runat="server" SelectionMode="Multiple" Rows="12" /></td>
          <td style="vertical-align: middle">
            <asp:Button ID="ImgBtnSelAll" runat="server" Text="&gt;&gt;" ToolTip="Grant all" /><br />
            <asp:Button ID="ImgBtnSel" runat="server" Text="&gt;" ToolTip="Grant selected" /><br />
            <asp:Button ID="ImgBtnDeSel" runat="server" Text="&lt;" ToolTip="Deny selected" /><br />
            <asp:Button ID="ImgBtnDeSelAll" runat="server" Text="&lt;&lt;" ToolTip="Deny all" /></td>
          <td>Granted<br />
            <asp:ListBox ID="lstGrantWebServices" runat="server" SelectionMode="Multiple" Rows="12" /></td>
        </tr>
      </table>
    </asp:Panel>
    <p>
      <asp:Button ID="btnVendorSave" runat="server" Text="Save" />
      <asp:Button ID="btnVendorCancel" runat="server" Text="Cancel" />
    </p>
  </asp:View>

</asp:MultiView>
