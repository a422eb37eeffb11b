<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="Admin_VELVIRA_ContactUsHistory" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Contact-us history</h2>
    <asp:Label ID="lblMessage" runat="server" />
    <asp:GridView ID="DgContactsHistory" runat="server" DataSourceID="ContactsHistoryDS" DataKeyNames="ContactHistoryID" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField HeaderText="No." DataField="ContactHistoryID" HtmlEncode="false" DataFormatString="&lt;a href=&quot;ContactHistoryDetail.aspx?ContactHistoryId={0}&quot;&gt;{0}&lt;/a&gt;" />
            <asp:BoundField HeaderText="First name" DataField="FirstName" />
            <asp:BoundField HeaderText="Last name" DataField="Lastname" />
            <asp:BoundField HeaderText="Email" DataField="Email" />
            <asp:BoundField HeaderText="Comment" DataField="Comment" />
            <asp:BoundField HeaderText="Date" DataField="CreatedDate" />
            <asp:TemplateField>
                <ItemTemplate><asp:Button ID="Button2" runat="server" CommandName="Select" Text="Delete" /></ItemTemplate>
            </asp:TemplateField>
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="ContactsHistoryDS" runat="server" ConnectionString="<%$ ConnectionStrings:BEService.Properties.Settings.TalneTixConnectionString %>"
        SelectCommand="SELECT * FROM VELVIRA_ContactsHistory ORDER BY ContactHistoryID DESC" />
</asp:Content>
