<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="UsbKey_UsbKeyBind" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>绑定 USB Key</title>
    <script type="text/javascript">
        // The USB key is read by its browser control, which no browser here has: ChPin finds no key
        // ("none"), and the page says so.
        function ChPin() { document.getElementById("PinStr").value = "none"; }
        function GetUserpinInfo() { return ""; }
        function $(id) { return document.getElementById(id); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div id="Login" runat="server">
            <table>
                <tr><td>用户名</td><td><input id="Text1" type="text" runat="server" /></td></tr>
                <tr><td>密码</td><td><input id="Text4" type="password" runat="server" /></td></tr>
                <tr><td>Pin 码</td><td><input id="Password1" type="password" runat="server" /></td></tr>
                <tr><td>验证码</td><td><input id="Text2" type="text" runat="server" size="6" autocomplete="off" />
                    <img src="../validate.aspx" alt="验证码" /></td></tr>
                <tr><td colspan="2"><asp:Button ID="Button2" runat="server" Text="绑定" />
                    <a id="LoginPage" href="PassWLogin.aspx">返回登录</a></td></tr>
            </table>
            <input id="Text3" type="text" runat="server" style="display:none" />
            <input id="PinStr" type="hidden" runat="server" />
            <input id="UsbkeyNo" type="hidden" runat="server" />
        </div>
        <asp:Label ID="JavaScriptText" runat="server" />
    </form>
</body>
</html>
