<%@ Page Language="C#" AutoEventWireup="true" CodeBehind="Default.aspx.cs" Inherits="WebApp._Default" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Web sample</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lblWelcome" runat="server" Text="Welcome to the web sample" />
        <asp:Button ID="btnSend" runat="server" Text="Send" />
        <p>Plain page text</p>
    </form>
</body>
</html>
