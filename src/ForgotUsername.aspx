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
    <%-- Declared by the page class, which gives them no behaviour. --%>
    <asp:PlaceHolder ID="UnusedPlaceHolder" runat="server" Visible="false">
      <gf:FieldLabel ID="LoginLabel" runat="server" />
      <gf:TextBox ID="LoginTextBox" runat="server" />
      <gf:FieldLabel ID="PasswordLabel" runat="server" />
      <gf:TextBox ID="PasswordTextBox" runat="server" TextMode="Password" />
      <gf:Button ID="SubmitButton" runat="server" CausesValidation="false" />
      <gf:Button ID="RegisterButton" runat="server" CausesValidation="false" />
      <gf:Label ID="VersionLabel" runat="server" />
    </asp:PlaceHolder>
  </form>
</body>
</html>
