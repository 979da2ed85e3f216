<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_InterNetMail_ReadMail" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>读邮件</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="LabelSubject" runat="server" /></h3>
        <div>发件人: <asp:Label ID="FormMail" runat="server" /> 日期: <asp:Label ID="DateTime" runat="server" /></div>
        <div id="MailAtt" runat="server">附件: <asp:Label ID="Att" runat="server" /></div>
        <hr />
        <asp:Label ID="LabelText" runat="server" />
    </form>
</body>
</html>
