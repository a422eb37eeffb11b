<%@ Control Language="C#" Inherits="UserLogin" %>
<asp:Label ID="lbl_Result" runat="server" />
User name: <asp:TextBox ID="txt_UserName" runat="server" />
Password: <asp:TextBox ID="txt_password" runat="server" TextMode="Password" />
<asp:Button ID="btn_login" runat="server" Text="Login" OnClick="btn_login_Click" />
