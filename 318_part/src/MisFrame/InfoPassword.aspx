<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_InfoPassWord" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改密码</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table align="center" cellpadding="4">
            <tr><td>原密码</td><td><input type="password" id="YPSW" runat="server" /></td></tr>
            <tr>
                <td>新密码</td>
                <td>
                    <input type="password" id="NPSW" runat="server" />
                    <asp:RegularExpressionValidator ID="UpasswordRE" runat="server" ControlToValidate="NPSW"
                        ValidationExpression="\w{1,20}" ErrorMessage="密码为1至20位字母、数字或下划线" Display="Dynamic" />
                </td>
            </tr>
            <tr><td>确认新密码</td><td><input type="password" id="QPSW" runat="server" /></td></tr>
            <tr><td colspan="2" align="center"><asp:Button ID="Button1" runat="server" Text="确定" /></td></tr>
        </table>
    </form>
</body>
</html>
