<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.usercontrols.ActivePersonifyAccountUserControl" %>
<div class="active-account">
  <p>
    <gf:Label ID="InstructionLabel" runat="server" Text="Enter your member details as the member site knows them and click &quot;Continue&quot;; you will then choose a user name and password." />
    <gf:Label ID="lblError" runat="server" Visible="false" Text="No member matches the details you entered. Please check them, or contact customer service." />
    <gf:Label ID="lblAlreadyExist" runat="server" Visible="false" Text="This member already has a login. Please sign in with it, or use &quot;Forgot your password?&quot; on the sign-in page." />
  </p>
  <%-- The fields of the ActiveAccount group in LoginTemplates/SSOSetting.xml are added here. --%>
  <table id="dynemicTable" runat="server">
  </table>
  <p>
    <gf:Button ID="SubmitButton" runat="server" Text="Continue" />
    <gf:Button ID="CancelButton" runat="server" Text="Cancel" CausesValidation="false" />
  </p>
</div>
