<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Pa_Borrow_Print" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>借阅单</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3>借阅单</h3>
        <table border="1" cellpadding="4" cellspacing="0">
            <tr><td>题名</td><td><asp:Label ID="Subject" runat="server" /></td></tr>
            <tr><td>份号</td><td><asp:Label ID="Ids" runat="server" /></td></tr>
            <tr><td>借阅人</td><td><asp:Label ID="Borrower" runat="server" /></td></tr>
            <tr><td>借出日期</td><td><asp:Label ID="BorroweDate" runat="server" /></td></tr>
            <tr><td>经办人</td><td><asp:Label ID="Officer" runat="server" /></td></tr>
        </table>
        <input type="button" value="打印" onclick="window.print()" />
    </form>
</body>
</html>
