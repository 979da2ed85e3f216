<%@ Page Language="C#" AutoEventWireup="false" Inherits="addGeog" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>存放地点</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3><asp:Label ID="Text_H" runat="server" /></h3>
        <table>
            <tr><td>编号</td><td><input type="text" id="Seq_No" runat="server" /></td></tr>
            <tr><td>名称</td><td><input type="text" id="Name" runat="server" /></td></tr>
            <tr><td>备注</td><td><input type="text" id="Des" runat="server" /></td></tr>
        </table>
        <input type="button" id="Button1" runat="server" value="确定" />
        <input type="button" id="NO" runat="server" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
