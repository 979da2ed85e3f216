<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_Leave" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>请假登记</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table>
            <tr><td>姓名</td><td><select id="Select1" runat="server"></select></td></tr>
            <tr><td>开始时间</td><td><input type="text" id="StTime" runat="server" /></td></tr>
            <tr><td>结束时间</td><td><input type="text" id="EndTime" runat="server" /></td></tr>
            <tr><td>事由</td><td><input type="text" id="Str" runat="server" /></td></tr>
            <tr><td colspan="2"><asp:Label ID="Label1" runat="server" /></td></tr>
            <tr><td colspan="2"><asp:Button ID="Button1" runat="server" Text="登记" OnClick="Button1_Click" /></td></tr>
        </table>
    </form>
</body>
</html>
