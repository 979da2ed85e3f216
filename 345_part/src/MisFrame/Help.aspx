<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_Help" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>帮助</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table align="center" cellpadding="4">
            <tr><td>用户</td><td><asp:Label ID="User_Name" runat="server" /></td></tr>
            <tr><td>版本</td><td><asp:Label ID="Ver_No" runat="server" /></td></tr>
            <tr><td>序列号</td><td><asp:Label ID="Xlh_No" runat="server" /></td></tr>
            <tr><td>授权</td><td><asp:Label ID="SSUserMun_no" runat="server" /></td></tr>
            <tr><td>系统更新</td><td><asp:Label ID="SystemUpdate" runat="server" /></td></tr>
            <tr><td colspan="2"><asp:Label ID="Mesbox" runat="server" /></td></tr>
        </table>
    </form>
</body>
</html>
