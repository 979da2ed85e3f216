<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_BorrowExt" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>借阅申请</title></head>
<body>
    <form id="form1" runat="server">
        <div id="PageDiv" runat="server"></div>
    </form>
</body>
</html>
