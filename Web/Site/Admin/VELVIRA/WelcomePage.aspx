<%@ Page Language="C#" MasterPageFile="~/Admin/MP.master" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Welcome to the back office</h2>
    <p>Use Security to manage users and groups, and WebMailer for the mailing list.</p>
</asp:Content>
