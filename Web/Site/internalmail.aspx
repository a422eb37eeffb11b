<%@ Page Language="C#" Inherits="draveren.MassMailer" %>
<!DOCTYPE html>
<html>
<head><title>Mass mail</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Panel ID="pnlForm" runat="server">
            From: <asp:TextBox ID="txtFrom" runat="server" />
            Subject: <asp:TextBox ID="txtSubject" runat="server" />
            Body: <asp:TextBox ID="txtBody" runat="server" TextMode="MultiLine" />
            <asp:Button ID="btnSubmit" runat="server" Text="Send" OnClick="Send_Mail" />
        </asp:Panel>
        <asp:Label ID="lblConfirmation" runat="server" />
    </form>
</body>
</html>
