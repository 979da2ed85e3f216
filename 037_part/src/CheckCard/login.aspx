<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_Login" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤登录</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table align="center">
            <tr><td>用户名</td><td><input type="text" id="Text1" runat="server" /></td></tr>
            <tr><td>密码</td><td><input type="password" id="Text2" runat="server" /></td></tr>
            <tr><td></td><td><input type="checkbox" id="Checkbox1" runat="server" />管理员</td></tr>
            <tr><td></td><td><input type="button" id="Button1" runat="server" value="登录" onserverclick="Button1_ServerClick" /></td></tr>
        </table>
    </form>
</body>
</html>
