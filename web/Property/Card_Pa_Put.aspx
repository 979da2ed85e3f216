<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Pa_Put" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>发放</title>
</head>
<body>
    <form id="Form_PaPut" runat="server">
        <h4>发放第<asp:Label ID="Sequence" runat="server" />份</h4>
        <table>
            <tr><td>领取人</td><td><asp:TextBox ID="Borrower" runat="server" /></td></tr>
            <tr><td>单位</td><td><asp:TextBox ID="Address" runat="server" /></td></tr>
            <tr><td>发放日期</td><td><asp:TextBox ID="Bo_Time" runat="server" /></td></tr>
            <tr><td>批准人</td><td><asp:TextBox ID="Ratifier" runat="server" /></td></tr>
        </table>
        <asp:Button ID="butSubmit" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
