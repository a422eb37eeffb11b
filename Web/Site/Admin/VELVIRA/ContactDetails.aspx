<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="Details" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Contact</h2>
    <asp:Label ID="lblMessage" runat="server" />
    <table>
        <tr><td>Title</td><td><asp:TextBox ID="txtTitle" runat="server" /></td></tr>
        <tr><td>First name</td><td><asp:TextBox ID="txtFirstName" runat="server" /></td></tr>
        <tr><td>Last name</td><td><asp:TextBox ID="txtLastName" runat="server" /></td></tr>
        <tr><td>Company</td><td><asp:TextBox ID="txtCompany" runat="server" /></td></tr>
        <tr><td>Telephone</td><td><asp:TextBox ID="txtTelephone" runat="server" /></td></tr>
        <tr><td>Fax</td><td><asp:TextBox ID="txtFax" runat="server" /></td></tr>
        <tr><td>Email</td><td><asp:TextBox ID="txtEmail" runat="server" /></td></tr>
        <tr><td>Address 1</td><td><asp:TextBox ID="txtAddress1" runat="server" /></td></tr>
        <tr><td>Address 2</td><td><asp:TextBox ID="txtAddress2" runat="server" /></td></tr>
        <tr><td>City</td><td><asp:TextBox ID="txtCity" runat="server" /></td></tr>
        <tr><td>State</td><td><asp:TextBox ID="txtState" runat="server" /></td></tr>
        <tr><td>Postal code</td><td><asp:TextBox ID="txtPostal" runat="server" /></td></tr>
        <tr><td>Country</td><td><asp:DropDownList ID="ddlCountries" runat="server" DataSourceID="ObjectDataSource2" DataTextField="Name" DataValueField="Name" /></td></tr>
        <tr><td>IP address</td><td><asp:Label ID="lblIP" runat="server" /></td></tr>
        <tr><td>Created</td><td><asp:Label ID="lblCreatedDate" runat="server" /></td></tr>
    </table>
    <asp:ObjectDataSource ID="ObjectDataSource2" runat="server" TypeName="BEService.VELVIRA" SelectMethod="GetAllCountries" />
    <asp:Button ID="btnUpdate" runat="server" Text="Update" />
</asp:Content>
