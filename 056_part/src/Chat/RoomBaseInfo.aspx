<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_RoomBaseInfo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>聊天室基本信息</title>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <table cellpadding="3">
            <tr><td>名称</td><td><asp:Label ID="lb_Name" runat="server" /></td></tr>
            <tr><td>描述</td><td><asp:Label ID="lb_Description" runat="server" /></td></tr>
            <tr><td>开始日期</td><td><asp:Label ID="lb_StartTime" runat="server" /></td></tr>
            <tr><td>结束日期</td><td><asp:Label ID="lb_EndTime" runat="server" /></td></tr>
            <tr><td>公告</td><td><asp:Label ID="lb_Announcement" runat="server" /></td></tr>
            <tr><td colspan="2">
                <asp:CheckBox ID="cb_limitusrs" runat="server" Text="限制用户" />
                <asp:CheckBox ID="cb_Secret" runat="server" Text="保密" />
                <asp:CheckBox ID="cb_Enable" runat="server" Text="启用" />
            </td></tr>
        </table>
    </form>
</body>
</html>
