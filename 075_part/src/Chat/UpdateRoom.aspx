<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_UpdateRoom" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= strtype %>聊天室</title>
    <base target="_self" />
    <script type="text/javascript">
        // A date box takes today's date on a double click; the limit link opens LimitUser.aspx (035) as a dialog.
        function ShowDateTime(box, kind) {
            var d = new Date(), v = prompt("日期 (yyyy-mm-dd)", box.value || d.getFullYear() + "-" + (d.getMonth() + 1) + "-" + d.getDate());
            if (v != null) box.value = v;
        }
        function callDialog(url, width, height) {
            return showModalDialog(url, window, "dialogWidth:" + width + "px;dialogHeight:" + height + "px");
        }
    </script>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <table cellpadding="3">
            <tr><td>名称</td><td><asp:TextBox ID="tb_Name" runat="server" Width="260" /></td></tr>
            <tr><td>描述</td><td><asp:TextBox ID="tb_Description" runat="server" Width="260" /></td></tr>
            <tr><td>公告</td><td><asp:TextBox ID="tb_Announcement" runat="server" TextMode="MultiLine" Rows="3" Width="260" /></td></tr>
            <tr><td>开始日期</td><td><asp:TextBox ID="tb_StartDate" runat="server" /></td></tr>
            <tr><td>结束日期</td><td><asp:TextBox ID="tb_EndDate" runat="server" /></td></tr>
            <tr><td colspan="2">
                <asp:CheckBox ID="cb_limitusrs" runat="server" Text="限制用户" />
                <a id="a" runat="server" href="#" style="display:none">选择用户</a>
                <asp:CheckBox ID="cb_Public" runat="server" Text="保密" />
                <asp:CheckBox ID="cb_Enable" runat="server" Text="启用" Checked="true" />
            </td></tr>
            <tr><td colspan="2" align="center">
                <asp:Button ID="ButtonAddNew" runat="server" Text="确定" OnClick="ButtonAddNew_Click" />
                <asp:Button ID="ButtonUpdate" runat="server" Text="关闭" UseSubmitBehavior="false" />
            </td></tr>
        </table>
    </form>
</body>
</html>
