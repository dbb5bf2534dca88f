<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.ForgotPasswordUserControl" %>
<div class="forgot-password">
  <p><gf:Label ID="InstructionLabel" runat="server" Text="Enter the e-mail address of your account and click &quot;Send Reset Password&quot;; we will send you a link to set a new password." /></p>
  <table>
    <tr>
      <td><gf:FieldLabel ID="EmailLabel" runat="server" Text="E-mail address" /></td>
      <td>
        <gf:TextBox ID="EmailTextBox" runat="server" MaxLength="255" Columns="40" />
        <gf:RequiredFieldValidator ID="EmailRequiredFieldValidator" runat="server" ControlToValidate="EmailTextBox" ValidationGroup="ForgotPassword" ErrorMessage="E-mail address is required." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td></td>
      <td><gf:Button ID="SendButton" runat="server" Text="Send Reset Password" ValidationGroup="ForgotPassword" /></td>
    </tr>
  </table>
  <p><gf:Label ID="ResultLabel" runat="server" Visible="false" /></p>
</div>
