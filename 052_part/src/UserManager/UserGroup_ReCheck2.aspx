<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_ReCheck2" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新增组</title>
</head>
<body>
    <form id="Form1" method="post" action="UserGroup_ReCheck2.aspx?action=1">
        <input type="hidden" id="Hidden1" runat="server" />
        <table align="center" cellpadding="3">
            <tr><th colspan="2">请确认新增组</th></tr>
            <tr><td>注册名</td><td><input type="text" id="Text1" runat="server" readonly="readonly" /></td></tr>
            <tr><td>中文名</td><td><input type="text" id="Text2" runat="server" readonly="readonly" /></td></tr>
            <tr><td>地址</td><td><input type="text" id="Text3" runat="server" readonly="readonly" /></td></tr>
            <tr><td>邮编</td><td><input type="text" id="Text4" runat="server" readonly="readonly" /></td></tr>
            <tr><td>电话</td><td><input type="text" id="Text5" runat="server" readonly="readonly" /></td></tr>
            <tr><td>Email</td><td><input type="text" id="Text6" runat="server" readonly="readonly" /></td></tr>
            <tr><td>说明</td><td><textarea id="Textarea1" runat="server" rows="3" cols="30" readonly="readonly"></textarea></td></tr>
            <tr><td colspan="2" align="center">
                <input type="submit" value="确定" />
                <input type="button" value="返回" onclick="var f = document.getElementById('Form1'); f.action = 'usergroup.aspx?action=0&pid=' + encodeURIComponent(document.getElementById('Hidden1').value); f.submit();" />
            </td></tr>
        </table>
    </form>
</body>
</html>
