<%@ Page AutoEventWireup="false" Inherits="RegisterConfirm" %>
<!DOCTYPE html>
<html>
<head><title>Confirmation</title></head>
<body>
    <asp:Label ID="lblMessage" runat="server" />
</body>
</html>
