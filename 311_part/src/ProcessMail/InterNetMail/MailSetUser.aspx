<%@ Page Language="C#" Inherits="ProcessMail_InterNetMail_MailSetUser" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>邮箱设置</title>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr><td>POP3 服务器</td><td><input type="text" id="POPSer" runat="server" /></td></tr>
            <tr><td>SMTP 服务器</td><td><input type="text" id="SMTPSer" runat="server" /></td></tr>
            <tr><td>邮件地址</td><td><input type="text" id="MailAdd" runat="server" /></td></tr>
            <tr><td>用户名</td><td><input type="text" id="MailUser" runat="server" /></td></tr>
            <tr><td>密码</td><td><input type="password" name="MailPsw" /></td></tr>
            <tr><td>每页邮件数</td><td><select id="SelectM" runat="server"><option>10</option><option>15</option><option>20</option></select>
                <input type="checkbox" id="CheckboxAuto" runat="server" />自动</td></tr>
        </table>
        <asp:Button ID="SetMail" runat="server" Text="确定" />
        <input type="button" id="ButtonC" runat="server" value="取消" />
    </form>
</body>
</html>
