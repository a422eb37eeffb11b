<%@ Page Language="C#" MasterPageFile="~/Admin/MP.master" Inherits="Admin_Default2" %>
<%@ Register Src="~/Admin/UserLogin.ascx" TagName="UserLogin" TagPrefix="uc1" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <uc1:UserLogin ID="UserLogin1" runat="server" OnLoad="UserLogin1_Load" />
</asp:Content>
