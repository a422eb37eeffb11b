<%@ Page AutoEventWireup="false" MasterPageFile="~/Admin/AdminMasterPage.master" Inherits="EditTemplate" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Edit template</h2>
    <asp:Label ID="lblMessage" runat="server" />
    Name: <asp:TextBox ID="Templatetxt" runat="server" />
    <CE:Editor ID="CuteEditor1" runat="server" />
    <asp:Button ID="Editbtn" runat="server" Text="Save" />
</asp:Content>
