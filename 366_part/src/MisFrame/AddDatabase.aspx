<%@ Page Language="C#" AutoEventWireup="false" Inherits="Def_AddDatabase" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加数据库</title>
</head>
<body>
    <form id="F1" runat="server">
        <input type="hidden" id="hidSvDesc" runat="server" />
        <table align="center" cellpadding="4">
            <tr><td colspan="2"><%= InterDes %> \ <%= ServerDes %></td></tr>
            <tr><td>数据库</td><td><select id="Select1" runat="server"></select><input type="text" id="Text1" runat="server" /></td></tr>
            <tr><td>描述</td><td><input type="text" name="Description" /></td></tr>
            <tr><td colspan="2" align="center"><input type="submit" id="Submit1" runat="server" value="确定" />
                <input type="button" value="取消" onclick="window.close();" /></td></tr>
        </table>
    </form>
</body>
</html>
