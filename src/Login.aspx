<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.Login" %>
<%-- Login only transfers to the login template page (Web.config loginTemplates). --%>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Sign in</title>
</head>
<body>
  <form id="LoginForm" runat="server">
  </form>
</body>
</html>
