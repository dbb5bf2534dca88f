<%@ Page Language="C#" AutoEventWireup="false" Inherits="System.Web.UI.Page" %>
<%@ Register TagPrefix="uc" TagName="SSOIMSConfiguration" Src="~/SSOIMSConfiguration.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>SSO administration</title>
</head>
<body>
  <form id="form1" runat="server">
    <uc:SSOIMSConfiguration ID="SSOIMSConfiguration1" runat="server" />
  </form>
</body>
</html>
