<%@ Control Language="C#" AutoEventWireup="false" Inherits="TIMSSSSO.Web.SSOVendorEmail" %>
<h2><asp:Label ID="Label1" runat="server" Text="E-mail a vendor" /></h2>
<table>
  <tr>
    <td>To</td>
    <td><asp:TextBox ID="txtTo" runat="server" Columns="60" AutoPostBack="true" /></td>
  </tr>
  <tr>
    <td>Subject</td>
    <td><asp:TextBox ID="txtSubject" runat="server" Columns="60" /></td>
  </tr>
  <tr>
    <td style="vertical-align: top">Message</td>
    <td><asp:TextBox ID="txtMessage" runat="server" TextMode="MultiLine" Columns="60" Rows="12" /></td>
  </tr>
  <tr>
    <td></td>
    <td>
      <asp:Button ID="btnSend" runat="server" Text="Send" />
      <asp:Button ID="btnCancel" runat="server" Text="Cancel" />
    </td>
  </tr>
</table>
