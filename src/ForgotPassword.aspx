<%@ Page Language="C#" AutoEventWireup="false" Inherits="Generic.Foundation.WebControls.PageBase" %>
<%@ Register TagPrefix="uc" TagName="ForgotPassword" Src="~/usercontrols/ForgotPasswordUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Forgot password</title>
</head>
<body>
  <form id="ForgotPasswordForm" runat="server">
    <h1>Forgot password</h1>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <uc:ForgotPassword ID="ForgotPasswordUserControl1" runat="server" />
  </form>
</body>
</html>
