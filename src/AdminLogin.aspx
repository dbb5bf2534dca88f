<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.AdminLogin" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <meta charset="utf-8" />
  <title>SSO administration - sign in</title>
</head>
<body>
  <form id="form1" runat="server">
    <h1>SSO administration</h1>
    <table>
      <tr>
        <td><asp:Label ID="lblUserName" runat="server" AssociatedControlID="txtUserName" Text="User name" /></td>
        <td><asp:TextBox ID="txtUserName" runat="server" MaxLength="100" /></td>
      </tr>
      <tr>
        <td><asp:Label ID="lblPassword" runat="server" AssociatedControlID="txtPassword" Text="Password" /></td>
        <td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" MaxLength="200" /></td>
      </tr>
      <tr>
        <td></td>
        <td><asp:Button ID="btnLogin" runat="server" Text="Sign in" /></td>
      </tr>
    </table>
    <p><asp:Label ID="lblMessage" runat="server" ForeColor="Red" EnableViewState="false" /></p>
  </form>
</body>
</html>
