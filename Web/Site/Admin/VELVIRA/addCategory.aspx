<%@ Page Language="C#" MasterPageFile="~/Admin/AdminMasterPage.master" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Add category</h2>
    <asp:DetailsView ID="CategoryForm" runat="server" DataSourceID="CategoryDS" DefaultMode="Insert" AutoGenerateRows="false">
        <Fields>
            <asp:TemplateField HeaderText="Category">
                <InsertItemTemplate>
                    <asp:TextBox ID="CategoryName" runat="server" Text='<%# Bind("CategoryName") %>' />
                    <asp:RequiredFieldValidator ID="CategoryNameRequired" runat="server" ControlToValidate="CategoryName" ErrorMessage="Please enter a category name" />
                </InsertItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Active">
                <InsertItemTemplate>
                    <asp:DropDownList ID="Active" runat="server" SelectedValue='<%# Bind("Active") %>'>
                        <asp:ListItem>Yes</asp:ListItem>
                        <asp:ListItem>No</asp:ListItem>
                    </asp:DropDownList>
                </InsertItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField>
                <InsertItemTemplate><asp:Button ID="btnInsert" runat="server" CommandName="Insert" Text="Add" /></InsertItemTemplate>
            </asp:TemplateField>
        </Fields>
    </asp:DetailsView>
    <asp:SqlDataSource ID="CategoryDS" runat="server" ConnectionString="<%$ ConnectionStrings:BEService.Properties.Settings.TalneTixConnectionString %>"
        InsertCommand="INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES (@CategoryName, @Language_ID, @Active)">
        <InsertParameters>
            <asp:Parameter Name="CategoryName" Type="String" />
            <asp:Parameter Name="Active" Type="String" />
            <asp:QueryStringParameter Name="Language_ID" QueryStringField="languageID" Type="Int32" />
        </InsertParameters>
    </asp:SqlDataSource>
    <asp:HyperLink runat="server" NavigateUrl="manageCategories.aspx" Text="Back to categories" />
</asp:Content>
