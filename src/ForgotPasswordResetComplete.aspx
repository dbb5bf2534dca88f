<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.ForgotPasswordResetComplete" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Password changed</title>
</head>
<body>
  <form id="ForgotPasswordResetCompleteForm" runat="server">
    <h1>Password changed</h1>
    <p><gf:Label ID="MessagePasswordChangedLabel" runat="server" Text="Your password has been changed." /></p>
    <p>
      <gf:FieldLabel ID="MessageFollowLinkLabel" runat="server" Text="You can now sign in with your new password:" />
      <gf:HyperLink ID="LoginHyperLink" runat="server" Text="Sign in" />
    </p>
  </form>
</body>
</html>
