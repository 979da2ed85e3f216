<%@ Page Language="C#" AutoEventWireup="false" Inherits="DefSendBox" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>设为默认发送箱</title>
    <base target="_self" />
</head>
<body style="font-size: 12px">
    <form id="Form1" runat="server">
        <div>将 <asp:Label ID="Path" runat="server" /> 设为默认发送箱</div>
        <asp:Button ID="Button1" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
