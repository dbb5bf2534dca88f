<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.LoginUserBase" %>
<%@ Register TagPrefix="uc" TagName="Register" Src="~/usercontrols/RegisterUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Create an account</title>
</head>
<body>
  <form id="RegisterForm" runat="server">
    <h1>Create an account</h1>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <uc:Register ID="RegisterUserControl1" runat="server" />
  </form>
</body>
</html>
