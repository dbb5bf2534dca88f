<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.ForgotUsername" %>
<!DOCTYPE html>
<html>
<head>
  <title>Forgot user name</title>
</head>
<body>
  <form id="ForgotUsernameForm" runat="server">
    <h1>Forgot user name</h1>
    <p><gf:Label ID="InstructionLabel" runat="server" Text="Your user name is usually your e-mail address. If you cannot remember it, please contact customer service." /></p>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <gf:BusinessValidator ID="CustomBusinessValidator" runat="server" />
  </form>
</body>
</html>
