<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_PswSet" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>设置密码</title>
</head>
<body>
    <form id="FrmPsw" runat="server">
        <table>
            <tr><td>新密码</td><td><input type="password" name="Psw1" value="**********" onfocus="if (this.value == '**********') this.value = '';" /></td></tr>
            <tr><td>确认密码</td><td><input type="password" name="Psw2" /></td></tr>
            <tr><td colspan="2" align="center"><asp:Button ID="ButSubmit" runat="server" Text="确定" /> <input type="button" value="取消" onclick="window.close();" /></td></tr>
        </table>
    </form>
</body>
</html>
