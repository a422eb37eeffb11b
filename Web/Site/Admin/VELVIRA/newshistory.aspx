<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="NewsHistory" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Newsletter history</h2>
    <asp:Label ID="lblMessage" runat="server" />
    <asp:GridView ID="DgNewsHistory" runat="server" DataSourceID="NewsDS" DataKeyNames="NewsID" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField HeaderText="No." DataField="NewsID" HtmlEncode="false" DataFormatString="&lt;a href=&quot;NewsDetails.aspx?NewsID={0}&quot;&gt;{0}&lt;/a&gt;" />
            <asp:BoundField HeaderText="From" DataField="NewsFrom" />
            <asp:BoundField HeaderText="Subject" DataField="NewsSubject" />
            <asp:TemplateField>
                <ItemTemplate><asp:Button ID="Button1" runat="server" CommandName="Select" Text="Delete" /></ItemTemplate>
            </asp:TemplateField>
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="NewsDS" runat="server" ConnectionString="<%$ ConnectionStrings:BEService.Properties.Settings.TalneTixConnectionString %>"
        SelectCommand="SELECT NewsID, NewsFrom, NewsSubject FROM VELVIRA_NewsHistory ORDER BY NewsID DESC" />
</asp:Content>
