<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="ContactHistory" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Contact-us message</h2>
    <asp:Label ID="lblMessage" runat="server" />
    <asp:DetailsView ID="DetailsView1" runat="server" DataSourceID="ObjectDataSource1" />
    <asp:ObjectDataSource ID="ObjectDataSource1" runat="server" TypeName="BEService.VELVIRA" SelectMethod="GetContactsHistoryByContactHistoryID">
        <SelectParameters>
            <asp:Parameter Name="ContactHistoryID" Type="Int32" />
        </SelectParameters>
    </asp:ObjectDataSource>
</asp:Content>
