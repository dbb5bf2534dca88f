<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.RegisterUserControl" %>
<div class="register">
  <p><gf:Label ID="InstructionLabel" runat="server" Text="Fill in the fields below and click &quot;Register&quot;." /></p>
  <gf:BusinessValidator ID="CustomBusinessValidator" runat="server" />
  <table>
    <tr>
      <td><gf:FieldLabel ID="EmailLabel" runat="server" Text="E-mail address" /></td>
      <td>
        <gf:TextBox ID="EmailTextBox" runat="server" MaxLength="255" Columns="40" />
        <gf:RequiredFieldValidator ID="EmailRequiredFieldValidator" runat="server" ControlToValidate="EmailTextBox"
          ErrorMessage="E-mail address is required." Display="Dynamic" />
        <gf:RegularExpressionValidator ID="EmailRegularExpressionValidator" runat="server" ControlToValidate="EmailTextBox"
          ErrorMessage="The e-mail address is not valid." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td><gf:FieldLabel ID="UsernameLabel" runat="server" Text="User name" /></td>
      <td>
        <gf:TextBox ID="UsernameTextBox" runat="server" MaxLength="100" />
        <gf:RequiredFieldValidator ID="UsernameRequiredFieldValidator" runat="server" ControlToValidate="UsernameTextBox"
          ErrorMessage="User name is required." Display="Dynamic" />
        <gf:RegularExpressionValidator ID="UserNameRegularExpressionValidator" runat="server" ControlToValidate="UsernameTextBox" Display="Dynamic" Enabled="False" />
      </td>
    </tr>
    <tr>
      <td><gf:FieldLabel ID="PasswordLabel" runat="server" Text="Password" /></td>
      <td>
        <gf:TextBox ID="PasswordTextBox" runat="server" TextMode="Password" MaxLength="100" />
        <gf:RequiredFieldValidator ID="PasswordRequiredFieldValidator" runat="server" ControlToValidate="PasswordTextBox"
          ErrorMessage="Password is required." Display="Dynamic" />
        <gf:RegularExpressionValidator ID="PasswordRegularExpressionValidator" runat="server" ControlToValidate="PasswordTextBox" Display="Dynamic" Enabled="False" />
      </td>
    </tr>
    <tr>
      <td><gf:FieldLabel ID="ConfirmPasswordLabel" runat="server" Text="Confirm password" /></td>
      <td>
        <gf:TextBox ID="ConfirmPasswordTextBox" runat="server" TextMode="Password" MaxLength="100" />
        <gf:RequiredFieldValidator ID="ConfirmPasswordRequiredFieldValidator" runat="server" ControlToValidate="ConfirmPasswordTextBox"
          ErrorMessage="Please confirm the password." Display="Dynamic" />
      </td>
    </tr>
    <asp:PlaceHolder ID="ExtraFieldsPlaceHolder" runat="server">
    <tr>
      <td><gf:FieldLabel ID="FirstNameLabel" runat="server" Text="First name" /></td>
      <td>
        <gf:TextBox ID="FirstNameTextBox" runat="server" MaxLength="100" />
        <gf:RequiredFieldValidator ID="FirstNameRequiredFieldValidator" runat="server" ControlToValidate="FirstNameTextBox"
          ErrorMessage="First name is required." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td><gf:FieldLabel ID="LastNameLabel" runat="server" Text="Last name" /></td>
      <td>
        <gf:TextBox ID="LastNameTextBox" runat="server" MaxLength="100" />
        <gf:RequiredFieldValidator ID="LastNameRequiredFieldValidator" runat="server" ControlToValidate="LastNameTextBox"
          ErrorMessage="Last name is required." Display="Dynamic" />
      </td>
    </tr>
    </asp:PlaceHolder>
    <tr>
      <td></td>
      <td>
        <gf:Button ID="SubmitButton" runat="server" Text="Register" />
        <gf:Button ID="CancelButton" runat="server" Text="Cancel" CausesValidation="false" />
      </td>
    </tr>
  </table>
</div>
