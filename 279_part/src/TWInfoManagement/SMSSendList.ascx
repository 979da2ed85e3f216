<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_SMSSendList" %>
<table>
    <tr><th>接收号码</th><th>内容</th><th>时间</th><th>状态</th></tr>
    <asp:Repeater ID="Enterprise" runat="server">
        <ItemTemplate>
            <tr>
                <td><%# HttpUtility.HtmlEncode(Eval("Mphone")) %></td>
                <td><%# HttpUtility.HtmlEncode(Eval("Subject")) %></td>
                <td><%# GetDataString(Eval("SendTime")) %></td>
                <td><%# GetStatus(Convert.ToInt32(Eval("Status"))) %></td>
            </tr>
        </ItemTemplate>
    </asp:Repeater>
</table>
