<%@ Page AutoEventWireup="false" Inherits="Register" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>Contact us</title></head>
<body>
    <p><%: Request.QueryString["msg"] %></p>
    <form id="form1" runat="server">
        <asp:Button ID="btnArRegister" runat="server" Text="عربي" />
        <asp:Label ID="lblMessage" runat="server" />
        Title: <asp:TextBox ID="txtTitle" runat="server" />
        First name: <asp:TextBox ID="txtFirstName" runat="server" />
        Last name: <asp:TextBox ID="txtLastName" runat="server" />
        Company: <asp:TextBox ID="txtcompany" runat="server" />
        Telephone: <asp:TextBox ID="txtTelephone" runat="server" />
        Fax: <asp:TextBox ID="txtFax" runat="server" />
        Email: <asp:TextBox ID="txtEmail" runat="server" />
        Address 1: <asp:TextBox ID="txtAddress1" runat="server" />
        Address 2: <asp:TextBox ID="txtAddress2" runat="server" />
        City: <asp:TextBox ID="txtCity" runat="server" />
        State: <asp:TextBox ID="txtState" runat="server" />
        Postal code: <asp:TextBox ID="txtPostal" runat="server" />
        Country: <asp:DropDownList ID="ddlCountries" runat="server" DataSourceID="ObjectDataSource2" DataTextField="Name" DataValueField="Name" />
        <asp:ObjectDataSource ID="ObjectDataSource2" runat="server" TypeName="BEService.VELVIRA" SelectMethod="GetAllCountries" />
        Comment: <asp:TextBox ID="txtComment" runat="server" TextMode="MultiLine" />
        <asp:CheckBox ID="CheckBox1" runat="server" AutoPostBack="true" Text="Subscribe to the newsletter" />
        <asp:Label ID="lblMessage2" runat="server" />
        <asp:CheckBoxList ID="chkCategory" runat="server" Visible="false" />
        <asp:Button ID="btnRegister" runat="server" Text="Send" />
        <asp:HyperLink ID="lnkconfirm" runat="server" Visible="false" />
    </form>
</body>
</html>
