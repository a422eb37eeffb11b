<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="manageCategories" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Categories</h2>
    <asp:Label ID="lblMessage" runat="server" />
    Language: <asp:DropDownList ID="cmbLanguages" runat="server" AutoPostBack="true" />
    <asp:GridView ID="DgCategories" runat="server" AllowPaging="true" PageSize="5" DataKeyNames="CategoryID" AutoGenerateColumns="false">
        <PagerSettings Mode="NextPreviousFirstLast" FirstPageText="First" PreviousPageText="Previous" NextPageText="Next" LastPageText="Last" />
        <Columns>
            <asp:BoundField HeaderText="No." DataField="CategoryID" />
            <asp:BoundField HeaderText="Category" DataField="CategoryName" />
            <asp:BoundField HeaderText="Active" DataField="Active" />
            <asp:TemplateField>
                <ItemTemplate><asp:Button ID="Button1" runat="server" CommandName="Select" Text="Delete" /></ItemTemplate>
            </asp:TemplateField>
        </Columns>
    </asp:GridView>
    <asp:Button ID="btnAddCategory" runat="server" Text="Add category" />
</asp:Content>
