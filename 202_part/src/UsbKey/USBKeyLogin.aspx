<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="MisFrame_USBKeyLogin" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>USB Key 登录</title>
    <script type="text/javascript">
        // The USB key is read by its browser control, which no browser here has: ChPin finds no key
        // ("none"), and the page says so.
        function ChPin() { document.getElementById("PinStr").value = "none"; }
        function GetUserpinInfo() { return ""; }
        function AxThridLoad() { }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div id="Login" runat="server">
            <table>
                <tr><td>用户名</td><td><input id="Text1" type="text" runat="server" /></td></tr>
                <tr><td>Pin 码</td><td><input id="Text4" type="password" runat="server" /></td></tr>
                <tr><td>验证码</td><td><input id="Text2" type="text" runat="server" size="6" autocomplete="off" />
                    <img src="../validate.aspx" alt="验证码" /></td></tr>
                <tr><td colspan="2"><asp:CheckBox ID="rpCheck" runat="server" Text="记住用户名" />
                    <asp:CheckBox ID="CheckBox1" runat="server" Text="使用控件" /></td></tr>
                <tr><td colspan="2"><input id="Button1" type="button" runat="server" value="登录" />
                    <input id="Button2" type="button" runat="server" value="重置" /></td></tr>
            </table>
            <input id="Text3" type="text" runat="server" style="display:none" />
            <input id="PinStr" type="hidden" runat="server" />
            <input id="UsbkeyNo" type="hidden" runat="server" />
        </div>
        <asp:Label ID="JavaScriptText" runat="server" />
    </form>
</body>
</html>
