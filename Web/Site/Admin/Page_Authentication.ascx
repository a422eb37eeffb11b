<%@ Control Language="C#" Inherits="Admin_Admin_Page_Authentication" %>
<asp:Label ID="Label1" runat="server" />
