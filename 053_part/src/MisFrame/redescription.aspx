<%@ Page Language="C#" AutoEventWireup="false" Inherits="Def_ReDescription" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改描述</title>
    <base target="_self" />
</head>
<body>
    <%-- The form posts to 233's redesc.aspx: it saves the description and answers the dialog's argument (top.right). --%>
    <form id="F1" runat="server" action="redesc.aspx">
        <table>
            <tr><td><%= XZ %>描述:</td><td><input type="text" id="Text1" runat="server" size="40" /></td></tr>
            <tr><td>服务器:</td><td><input type="text" id="Text2" runat="server" readonly="readonly" /></td></tr>
            <tr><td>数据库:</td><td><input type="text" id="Text3" runat="server" readonly="readonly" /></td></tr>
        </table>
        <input type="hidden" id="Hidden1" runat="server" />
        <input type="submit" id="Submit1" runat="server" value="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
