<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_InterNetMail_MailFrame" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Internet 邮件</title>
</head>
<body style="margin:0">
    <form id="form1" runat="server">
        <iframe name="MailMain" style="width:100%; height:95vh; border:0"></iframe>
        <asp:Label ID="Java" runat="server" />
    </form>
</body>
</html>
