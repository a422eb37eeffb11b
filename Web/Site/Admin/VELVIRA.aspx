<%@ Page Language="C#" MasterPageFile="~/Admin/MP.master" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>WebMailer</h2>
    <ul>
        <li><a href="../internalmail.aspx">Send a newsletter to all subscribers</a></li>
        <li><a href="VELVIRA/newshistory.aspx">Newsletter history</a></li>
        <li><a href="VELVIRA/ContactUsHistory.aspx">Contact-us history</a></li>
        <li><a href="VELVIRA/manageCategories.aspx">Categories</a></li>
        <li><a href="VELVIRA/manageTemplates.aspx">Templates</a></li>
    </ul>
</asp:Content>
