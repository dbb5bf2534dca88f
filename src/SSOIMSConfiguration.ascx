<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.SSOIMSConfiguration" %>
<table style="width: 100%">
  <tr>
    <td style="width: 200px; vertical-align: top">
      <telerik:RadPanelBar ID="PanelBarList" runat="server">
        <Items>
          <telerik:RadPanelItem Text="SSO administration">
            <Items>
              <telerik:RadPanelItem Text="Vendors" NavigateUrl="s=1" />
              <telerik:RadPanelItem Text="E-mail a vendor" NavigateUrl="s=2" />
              <telerik:RadPanelItem Text="Roles" NavigateUrl="s=3" />
              <telerik:RadPanelItem Text="Customer roles" NavigateUrl="s=5" />
            </Items>
          </telerik:RadPanelItem>
        </Items>
      </telerik:RadPanelBar>
    </td>
    <td style="vertical-align: top">
      <telerik:RadAjaxPanel ID="ajaxPanel" runat="server" />
    </td>
  </tr>
</table>
