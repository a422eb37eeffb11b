<%@ Page AutoEventWireup="false" Inherits="Admin_VELVIRA_Unsubscribe" %>
<!DOCTYPE html>
<html>
<head><title>Unsubscribe</title></head>
<body>
    <asp:Label ID="lblMessage" runat="server" />
</body>
</html>
