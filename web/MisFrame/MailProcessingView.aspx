<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_MailProcessingView" %>
<%-- 088's mail links: a mail in process, its step marked (written). --%>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>流程邮件</title></head>
<body style="font-size: 12px">
    <h3><asp:Label ID="LabSubject" runat="server" /></h3>
    <table border="1" cellpadding="3" style="border-collapse: collapse; font-size: 12px" width="100%">
        <tr><th>流程</th><th>处理人</th><th>步骤</th><th>收到时间</th><th>处理时间</th><th>批注</th></tr>
        <asp:Literal ID="MailRows" runat="server" />
    </table>
</body>
</html>
