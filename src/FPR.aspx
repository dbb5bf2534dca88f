<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.FPR" %>
<%@ Register TagPrefix="uc" TagName="PasswordReset" Src="~/usercontrols/PasswordResetUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Set a new password</title>
</head>
<body>
  <form id="FPRForm" runat="server">
    <h1>Set a new password</h1>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <uc:PasswordReset ID="PasswordResetUserControl1" runat="server" />
  </form>
</body>
</html>
