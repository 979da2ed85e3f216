<%@ Page Language="C#" AutoEventWireup="false" Inherits="MailViewRpt3" %>
<%-- 321's 打印3: an HTML file's page with its process mail's sheet (written). --%>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>流程邮件处理单</title>
<style>.TAB { border-collapse: collapse; font-size: 12px; }</style></head>
<body>
    <h3 align="center"><asp:Label ID="LabSubject" runat="server" /></h3>
    <div style="width: 640px; margin: auto; page-break-after: always"><asp:Literal ID="FileBody" runat="server" /></div>
    <p align="center" style="font-size: 12px">文号: <asp:Label ID="Labfileno" runat="server" /> 日期: <asp:Label ID="LabFileDate" runat="server" /></p>
    <table class="TAB" border="1" cellpadding="3" width="640" align="center">
        <tr><th>流程</th><th>步骤</th><th>处理人</th><th>处理时间</th><th>意见</th></tr>
        <asp:Literal ID="MailRows" runat="server" />
    </table>
</body>
</html>
