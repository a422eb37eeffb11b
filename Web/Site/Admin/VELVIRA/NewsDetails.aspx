<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="NewsDetails" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Newsletter</h2>
    <asp:Label ID="lblMessage" runat="server" />
    <table>
        <tr><td>From</td><td><asp:Label ID="lblFrom" runat="server" /></td></tr>
        <tr><td>To</td><td><asp:Label ID="lblTo" runat="server" /></td></tr>
        <tr><td>Subject</td><td><asp:Label ID="lblSubject" runat="server" /></td></tr>
        <tr><td>Attachments</td><td><asp:Label ID="lblAttachments" runat="server" /><asp:Label ID="lblNewsAttach" runat="server" /></td></tr>
        <tr><td>Body</td><td><asp:Label ID="lblBody" runat="server" /><asp:Label ID="lblNewsBody" runat="server" /></td></tr>
    </table>
</asp:Content>
