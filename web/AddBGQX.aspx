<%@ Page Language="C#" AutoEventWireup="false" Inherits="AddBGQX" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>保管期限</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h4><asp:Label ID="Text_H" runat="server" /></h4>
        <p>保管期限 <input type="text" id="BGQX" runat="server" /></p>
        <input type="button" id="OK" runat="server" value="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
