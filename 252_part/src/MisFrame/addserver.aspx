<%@ Page Language="C#" AutoEventWireup="false" Inherits="Def_AddServer" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加服务器</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table align="center" cellpadding="4">
            <tr><td colspan="2"><%= InterDes %></td></tr>
            <tr><td>服务器名</td><td><input type="text" name="ServerN" /></td></tr>
            <tr><td>描述</td><td><input type="text" name="Description" /></td></tr>
            <tr><td colspan="2" align="center"><input type="submit" id="Submit1" runat="server" value="确定" />
                <input type="button" value="取消" onclick="window.close();" /></td></tr>
        </table>
    </form>
</body>
</html>
