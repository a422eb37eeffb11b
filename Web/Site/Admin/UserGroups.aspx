<%@ Page Language="C#" MasterPageFile="~/Admin/MP.master" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:GridView ID="GV_Groups" runat="server" DataSourceID="RolesDS" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField DataField="ID" HeaderText="ID" />
            <asp:BoundField DataField="Name" HeaderText="Group" />
        </Columns>
    </asp:GridView>
    <asp:ObjectDataSource ID="RolesDS" runat="server" TypeName="BEService.Roles" SelectMethod="GetAllRoles" />
</asp:Content>
