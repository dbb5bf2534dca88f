<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.PasswordResetUserControl" %>
<div class="password-reset">
  <p><gf:Label ID="InstructionLabel" runat="server" Text="Enter your new password twice and click &quot;Set Password&quot;." /></p>
  <gf:BusinessValidator ID="CustomBusinessValidator" runat="server" />
  <table>
    <tr>
      <td><gf:FieldLabel ID="NewPasswordLabel" runat="server" Text="New password" /></td>
      <td>
        <gf:TextBox ID="NewPasswordTextBox" runat="server" TextMode="Password" MaxLength="100" />
        <gf:RequiredFieldValidator ID="NewPasswordRequiredFieldValidator" runat="server" ControlToValidate="NewPasswordTextBox"
          ErrorMessage="New password is required." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td><gf:FieldLabel ID="ConfirmPasswordLabel" runat="server" Text="Confirm new password" /></td>
      <td>
        <gf:TextBox ID="ConfirmPasswordTextBox" runat="server" TextMode="Password" MaxLength="100" />
        <gf:RequiredFieldValidator ID="ConfirmPasswordRequiredFieldValidator" runat="server" ControlToValidate="ConfirmPasswordTextBox"
          ErrorMessage="Please confirm the new password." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td></td>
      <td><gf:Button ID="SubmitButton" runat="server" Text="Set Password" /></td>
    </tr>
  </table>
</div>
