<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" %>
<%-- 364's 修改密码, for a user logged in with a USB key, opens ../UsbKey/UsbKeyUnBind.aspx (620x400), which no part holds: it
     unbinds the user's key, beside 111's UsbKeyBind.aspx, which binds one. Once the key's control has checked its PIN, the
     account gets a password again (ZaltaTro's Cls_UpdatePassword, MD5 as 364 and the login keep it). --%>
<script runat="server">
    protected override void OnLoad(EventArgs e)
    {
        base.OnLoad(e);
        Button2.Attributes.Add("onclick", "ChPin(); " + ClientScript.GetPostBackEventReference(Button2, "Click") + ";this.disabled=true;");
        UserName.Text = ClsPub.curName;
    }

    void Button2_Click(object sender, EventArgs e)
    {
        if (PinStr.Value == "none") { JavaScriptText.Text = "<script>alert(\"加载控件失败!\");</" + "script>"; return; }
        if (PinStr.Value != "true") { JavaScriptText.Text = "<script>alert(\"Pin码错误!\");</" + "script>"; return; }
        if (Password2.Value != Password3.Value)
        {
            JavaScriptText.Text = "<script>alert('你输入的新密码与新密码确认不相符,请重新输入!');</" + "script>";
            return;
        }
        string psw = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Password2.Value, "MD5");
        var up = new ZaltaTro.ClTo_U.Cls_UpdatePassword();
        var cn = new ClsPub().cnQuatatix;
        up.NewPassword = psw;
        up.UpdatePassword(ref cn);
        cn.Close();
        ClsPub.Password = psw;
        Session.Remove("USBKEYLOGIN");
        JavaScriptText.Text = "<script>alert('解除绑定成功,请用新密码登录!');window.close();</" + "script>";
    }
</script>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>解除 USB Key 绑定</title>
    <script type="text/javascript">
        // The USB key is read by its browser control, which no browser here has: ChPin finds no key
        // ("none"), and the page says so.
        function ChPin() { document.getElementById("PinStr").value = "none"; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr><td>用户名</td><td><asp:Label ID="UserName" runat="server" /></td></tr>
            <tr><td>Pin 码</td><td><input id="Password1" type="password" runat="server" /></td></tr>
            <tr><td>新密码</td><td><input id="Password2" type="password" runat="server" /></td></tr>
            <tr><td>新密码确认</td><td><input id="Password3" type="password" runat="server" /></td></tr>
            <tr><td colspan="2"><asp:Button ID="Button2" runat="server" Text="解除绑定" OnClick="Button2_Click" /></td></tr>
        </table>
        <input id="PinStr" type="hidden" runat="server" />
        <asp:Label ID="JavaScriptText" runat="server" />
    </form>
</body>
</html>
