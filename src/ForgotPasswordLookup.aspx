<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.ForgotPasswordLookup" %>
<%@ Register TagPrefix="uc" TagName="LookUpEmail" Src="~/usercontrols/LookUpEmailUserControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="ForgotPassword" Src="~/usercontrols/ForgotPasswordUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Forgot password</title>
</head>
<body>
  <form id="ForgotPasswordLookupForm" runat="server">
    <h1>Forgot password</h1>
    <gf:Label ID="InstructionLabel" runat="server" />
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <gf:BusinessValidator ID="CustomBusinessValidator" runat="server" />
    <uc:LookUpEmail ID="LookUpEmailUserControl1" runat="server" />
    <uc:ForgotPassword ID="ForgotPasswordUserControl1" runat="server" />
  </form>
</body>
</html>
