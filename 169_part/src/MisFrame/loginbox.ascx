<%@ Control Language="C#" AutoEventWireup="false" Inherits="MisFrame_loginbox" %>
<script type="text/javascript">
    // AdCheck's onclick: the choice to use the ActiveX controls is posted with the form.
    function userActive(on) { }
</script>
<table>
    <tr><td>用户名</td><td><asp:TextBox ID="User_Name" runat="server" /></td></tr>
    <tr><td>密码</td><td><asp:TextBox ID="User_Psw" runat="server" TextMode="Password" /></td></tr>
    <tr><td>验证码</td><td><input id="Numcode" type="text" runat="server" size="6" /> <img src="../validate.aspx" alt="验证码" /></td></tr>
    <tr><td colspan="2"><asp:CheckBox ID="rpCheck" runat="server" Text="记住密码" />
        <asp:CheckBox ID="AdCheck" runat="server" Text="使用控件" /></td></tr>
    <tr><td colspan="2"><asp:ImageButton ID="Login_B" runat="server" AlternateText="登录" />
        <asp:ImageButton ID="ReSet_B" runat="server" AlternateText="重置" /></td></tr>
</table>
