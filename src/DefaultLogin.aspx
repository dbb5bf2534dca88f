<%@ Page Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.DefaultLogin" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="~/usercontrols/FooterUserControl.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
  <title>Sign in</title>
</head>
<body>
  <form id="LoginForm" runat="server" defaultbutton="SubmitButton">
    <h1>Sign in</h1>
    <gf:ValidationSummary ID="MainValidationSummary" runat="server" />
    <gf:BusinessValidator ID="CustomBusinessValidator" runat="server" />
    <table>
      <tr>
        <td>User name</td>
        <td>
          <gf:TextBox ID="LoginTextBox" runat="server" MaxLength="100" />
          <gf:RegularExpressionValidator ID="UserNameRegularExpressionValidator" runat="server"
            ControlToValidate="LoginTextBox" Display="Dynamic" Enabled="False" />
        </td>
      </tr>
      <tr>
        <td>Password</td>
        <td>
          <gf:TextBox ID="PasswordTextBox" runat="server" TextMode="Password" MaxLength="100" />
          <gf:RegularExpressionValidator ID="PasswordRegularExpressionValidator" runat="server"
            ControlToValidate="PasswordTextBox" Display="Dynamic" Enabled="False" />
        </td>
      </tr>
      <tr>
        <td></td>
        <td><gf:CheckBox ID="RememberMeCheckBox" runat="server" Text="Remember me" /></td>
      </tr>
      <tr>
        <td></td>
        <td><gf:CheckBox ID="ChangeEmailCheckBox" runat="server" Text="Change my e-mail address" Visible="false" /></td>
      </tr>
      <tr>
        <td></td>
        <td>
          <gf:Button ID="SubmitButton" runat="server" Text="Sign in" />
          <gf:Button ID="btnLogout" runat="server" Text="Sign out" CausesValidation="false" />
        </td>
      </tr>
    </table>
    <ul>
      <li><gf:HyperLink ID="ForgotPasswordHyperLink" runat="server" Text="Forgot your password?" /></li>
      <li><gf:HyperLink ID="ResetPasswordHyperLink" runat="server" Text="Reset your password" /></li>
      <li><gf:HyperLink ID="PwdReminderLink" runat="server" NavigateUrl="~/ForgotPasswordLookup.aspx" Text="Find your account by Member ID" /></li>
      <li><gf:HyperLink ID="ResetUsernameHyperLink" runat="server" Text="Forgot your user name?" /></li>
      <li><gf:HyperLink ID="RegisterHyperLink" runat="server" Text="Create an account" /></li>
    </ul>
    <asp:Panel ID="pnlActive" runat="server">
      <p>Already a member but never signed in here?
        <gf:HyperLink ID="ActiveAccountHyperLink" runat="server" Text="Activate your member account" /></p>
    </asp:Panel>
    <uc:Footer ID="FooterUserControl1" runat="server" />
  </form>
</body>
</html>
