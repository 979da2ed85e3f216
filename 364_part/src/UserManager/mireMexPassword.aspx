<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_mireMexPassword" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改密码</title>
</head>
<body>
    <form id="FORM1" runat="server">
        <table id="BodyTable" runat="server" align="center" cellpadding="4">
            <tr><td>用户名</td><td><asp:Label ID="UserName" runat="server" /></td></tr>
            <tr><td>姓名</td><td><asp:Label ID="UserCName" runat="server" /></td></tr>
            <tr><td>原密码</td><td><input type="password" id="Password1" runat="server" /></td></tr>
            <tr><td>新密码</td><td><input type="password" id="Password2" runat="server" /></td></tr>
            <tr><td>确认新密码</td><td><input type="password" id="Password3" runat="server" /></td></tr>
            <tr><td colspan="2" align="center"><asp:Button ID="Button1" runat="server" Text="确定" /></td></tr>
        </table>
        <asp:Label ID="JavaScriptStr" runat="server" />
    </form>
</body>
</html>
