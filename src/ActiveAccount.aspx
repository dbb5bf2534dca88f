<%@ Page Language="C#" AutoEventWireup="false" Inherits="Generic.Foundation.WebControls.PageBase" %>
<%@ Register TagPrefix="uc" TagName="ActiveAccount" Src="~/usercontrols/ActivePersonifyAccountUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Activate your member account</title>
</head>
<body>
  <form id="ActiveAccountForm" runat="server">
    <h1>Activate your member account</h1>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <uc:ActiveAccount ID="ActivePersonifyAccountUserControl1" runat="server" />
  </form>
</body>
</html>
