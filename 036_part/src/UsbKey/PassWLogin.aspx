<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="PublicFile_login" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户登录</title>
    <script type="text/javascript">
        // After a login the page writes, in two scripts, what its dialog frame's parent is to do:
        // reload, then closeWin(). As the top window it stands in for that parent itself (a browser
        // would carry out the reload, started first, and drop closeWin's navigation): closing the
        // login goes on to the main frame.
        function closeWin() { location.href = "../MisFrame/manage.aspx"; }
        if (window.parent === window) window.parent = { location: null, closeWin: closeWin };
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
