<%@ Page Language="C#" AutoEventWireup="false" Inherits="addZTC" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>主题词</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h4><asp:Label ID="Text_H" runat="server" /></h4>
        <table>
            <tr><td>编号</td><td><input type="text" id="Seq_No" runat="server" /></td></tr>
            <tr><td>主题词</td><td><input type="text" id="Name" runat="server" /></td></tr>
            <tr><td>范围词</td><td><input type="text" id="FWC" runat="server" /></td></tr>
            <tr><td>分类号</td><td><input type="text" id="FLC" runat="server" /></td></tr>
            <tr><td>说明</td><td><input type="text" id="Des" runat="server" /></td></tr>
        </table>
        <input type="button" id="OK" runat="server" value="确定" />
        <input type="button" id="NO" runat="server" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
