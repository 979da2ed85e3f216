<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chpara" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>设置密保问题</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table align="center" cellpadding="4">
            <tr><td>登录密码</td><td><input type="password" id="YPSW" runat="server" /></td></tr>
            <tr>
                <td>密保问题</td>
                <td>
                    <select id="SNParaQ" runat="server" onchange="document.getElementById('NParaQ').value=this.value;">
                        <option value="">(自己填写)</option>
                        <option>我的出生地是?</option>
                        <option>我母亲的名字是?</option>
                        <option>我的小学校名是?</option>
                    </select>
                    <input type="text" id="NParaQ" runat="server" />
                </td>
            </tr>
            <tr><td>答案</td><td><input type="text" id="NparaA" runat="server" /></td></tr>
            <tr><td colspan="2" align="center"><asp:Button ID="Button1" runat="server" Text="确定" /></td></tr>
        </table>
    </form>
</body>
</html>
