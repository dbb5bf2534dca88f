<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.LookUpEmailUserControl" %>
<div class="lookup-email">
  <p><gf:Label ID="InstructionLabel" runat="server" Text="Enter your Member ID and click &quot;Continue&quot;." /></p>
  <table>
    <tr>
      <td><gf:FieldLabel ID="MemberIdLabel" runat="server" Text="Member ID" /></td>
      <td>
        <gf:TextBox ID="MemberIdTextBox" runat="server" MaxLength="50" />
        <gf:RequiredFieldValidator ID="MemberIdRequiredFieldValidator" runat="server" ControlToValidate="MemberIdTextBox" ValidationGroup="LookUpEmail" ErrorMessage="Member ID is required." Display="Dynamic" />
      </td>
    </tr>
    <tr>
      <td></td>
      <td><gf:Button ID="LookUpButton" runat="server" Text="Continue" ValidationGroup="LookUpEmail" /></td>
    </tr>
  </table>
</div>
