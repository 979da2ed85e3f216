<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_mireMexMailBox" %>
<%-- 170's 返回: the user's process mail box (written). --%>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>流程邮局</title></head>
<body style="font-size: 12px">
    <h3>待办邮件</h3> <a href="InterNetMailBox.aspx">互联网邮件</a>
    <table border="1" cellpadding="3" style="border-collapse: collapse; font-size: 12px" width="100%">
        <tr><th>步骤</th><th>标题</th><th>收到时间</th><th>状态</th></tr>
        <asp:Literal ID="MailRows" runat="server" />
    </table>
</body>
</html>
