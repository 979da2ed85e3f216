<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_SetWorkTimeInfo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>工作时间设置</title>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <div>工作时间设置: <asp:Label ID="UserCName" runat="server" /> <a href="javascript:history.back()">返回</a></div>
        <table border="1" cellspacing="0" cellpadding="2">
            <tr><td></td><td>名称</td><td>时段一</td><td>时段二</td><td>时段三</td><td>时段四</td><td>工时</td></tr>
            <asp:Repeater ID="Weeks" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><%# WeekName((int)Container.DataItem) %></td>
                        <td><asp:TextBox ID="WName" runat="server" Columns="8" Text='<%# Value((int)Container.DataItem, "WName") %>' /></td>
                        <td><asp:TextBox ID="StartTime1" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "StartTime1") %>' />-<asp:TextBox ID="EndTime1" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "EndTime1") %>' /></td>
                        <td><asp:TextBox ID="StartTime2" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "StartTime2") %>' />-<asp:TextBox ID="EndTime2" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "EndTime2") %>' /></td>
                        <td><asp:TextBox ID="StartTime3" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "StartTime3") %>' />-<asp:TextBox ID="EndTime3" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "EndTime3") %>' /></td>
                        <td><asp:TextBox ID="StartTime4" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "StartTime4") %>' />-<asp:TextBox ID="EndTime4" runat="server" Columns="5" Text='<%# Value((int)Container.DataItem, "EndTime4") %>' /></td>
                        <td><%# Value((int)Container.DataItem, "Whour") %></td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <asp:Button ID="Button1" runat="server" Text="保存" /> <asp:Label ID="Msg" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
