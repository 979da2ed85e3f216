<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="PublicFile_login" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户登录</title>
    <script type="text/javascript">
        // Called by the script that the page writes after a login: this page is the top window
        // (its parent), and closing the login goes on to the main frame.
        function closeWin() { location.href = "../MisFrame/manage.aspx"; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr><td>用户名</td><td><input id="User_Name" type="text" runat="server" /></td></tr>
            <tr><td>密码</td><td><asp:TextBox ID="User_Psw" runat="server" TextMode="Password" /></td></tr>
            <tr><td>验证码</td><td><input id="Numcode" type="text" runat="server" size="6" autocomplete="off" />
                <img src="../validate.aspx" alt="验证码" /></td></tr>
            <tr><td colspan="2"><asp:CheckBox ID="rpCheck" runat="server" Text="记住密码" /></td></tr>
            <tr><td colspan="2"><input id="Button1" type="button" runat="server" value="登录" />
                <input id="Button2" type="button" runat="server" value="重置" /></td></tr>
        </table>
        <asp:Label ID="JavaScriptText" runat="server" />
    </form>
</body>
</html>
