<%@ Page Language="C#" MasterPageFile="~/Admin/AdminMasterPage.master" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Templates</h2>
    <asp:HyperLink runat="server" NavigateUrl="createTemplate.aspx" Text="New template" />
    <asp:GridView runat="server" DataSourceID="TemplatesDS" AutoGenerateColumns="false" EmptyDataText="No templates">
        <Columns>
            <asp:BoundField HeaderText="No." DataField="TemplateID" />
            <asp:HyperLinkField HeaderText="Template" DataTextField="TemplateName" DataNavigateUrlFields="TemplateID" DataNavigateUrlFormatString="EditTemplate.aspx?TemplateID={0}" />
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="TemplatesDS" runat="server" ConnectionString="<%$ ConnectionStrings:BEService.Properties.Settings.TalneTixConnectionString %>"
        SelectCommand="SELECT TemplateID, TemplateName FROM VELVIRA_Templates ORDER BY TemplateID" />
</asp:Content>
