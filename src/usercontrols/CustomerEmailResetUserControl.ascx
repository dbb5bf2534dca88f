<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.CustomerEmailResetUserControl" %>
<div class="email-reset">
  <p><gf:Label ID="InstructionLabel" runat="server" Text="Please enter your new e-mail address twice and click &quot;Change E-mail&quot;." /></p>
  <p><gf:FieldLabel ID="CurrentEmailLabel" runat="server" /></p>
  <gf:BusinessValidator ID="PasswordMatchValidator" runat="server" />
  <gf:BusinessValidator ID="CustomBusinessValidator" runat="server" />
  <table>
    <tr>
      <td><gf:FieldLabel ID="NewEmailLabel" runat="server" Text="New e-mail address" /></td>
      <td>
        <gf:TextBox ID="NewEmailTextBox" runat="server" MaxLength="255" Columns="40" />
        <gf:RequiredFieldValidator ID="PasswordRequiredFieldValidator" runat="server" ControlToValidate="NewEmailTextBox"
          ErrorMessage="New e-mail address is required." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td><gf:FieldLabel ID="ConfirmEmailLabel" runat="server" Text="Confirm new e-mail address" /></td>
      <td>
        <gf:TextBox ID="ConfirmEmailTextBox" runat="server" MaxLength="255" Columns="40" />
        <gf:RequiredFieldValidator ID="ConfirmPasswordRequiredFieldValidator" runat="server" ControlToValidate="ConfirmEmailTextBox"
          ErrorMessage="Please confirm the new e-mail address." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td></td>
      <td>
        <gf:Button ID="SubmitButton" runat="server" Text="Change E-mail" />
        <gf:Button ID="CancelButton" runat="server" Text="Cancel" CausesValidation="false" />
      </td>
    </tr>
  </table>
</div>
