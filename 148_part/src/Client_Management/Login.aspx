<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_Login" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>客户资料登录</title>
</head>
<body>
    <form id="Form1" runat="server">
        用户名 <input type="text" id="Text1" runat="server" />
        密码 <input type="password" id="Text2" runat="server" />
        <input type="button" id="Button1" value="登录" runat="server" />
    </form>
</body>
</html>
