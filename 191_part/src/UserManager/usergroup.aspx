<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_usergroup" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= tl %></title>
</head>
<body>
    <form method="post" action="UserGroup_ReCheck2.aspx?action=<%= action == 2 ? 2 : 0 %>">
        <input type="hidden" name="UID" value="<%= uid %>" />
        <input type="hidden" id="pid" runat="server" />
        <table align="center" cellpadding="3">
            <tr><th colspan="2"><%= tl %></th></tr>
            <tr><td>注册名</td><td><input type="text" id="GroupRegName" runat="server" /></td></tr>
            <tr><td>中文名</td><td><input type="text" id="GroupCName" runat="server" /></td></tr>
            <tr><td>地址</td><td><input type="text" id="Address" runat="server" /></td></tr>
            <tr><td>邮编</td><td><input type="text" id="Zip" runat="server" /></td></tr>
            <tr><td>电话</td><td><input type="text" id="Tel" runat="server" /></td></tr>
            <tr><td>Email</td><td><input type="text" id="Email" runat="server" /></td></tr>
            <tr><td>说明</td><td><textarea id="Explanation" runat="server" rows="3" cols="30"></textarea></td></tr>
            <tr><td colspan="2" align="center"><input type="submit" value="确定" /> <input type="button" value="取消" onclick="window.close();" /></td></tr>
        </table>
    </form>
</body>
</html>
