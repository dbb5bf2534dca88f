<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.CER" %>
<%@ Register TagPrefix="uc" TagName="CustomerEmailReset" Src="~/usercontrols/CustomerEmailResetUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Change your e-mail address</title>
</head>
<body>
  <form id="CERForm" runat="server">
    <h1>Change your e-mail address</h1>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <uc:CustomerEmailReset ID="CustomerEmailResetUserControl1" runat="server" />
  </form>
</body>
</html>
