<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.FooterUserControl" %>
<div class="footer">
  <gf:Label ID="VersionLabel" runat="server" />
</div>
