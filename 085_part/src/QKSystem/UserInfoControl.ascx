<%@ Control Language="C#" AutoEventWireup="false" Inherits="QKSystem_UserInfoControl" %>
<table id="Person" runat="server" cellpadding="4">
    <tr>
        <td>姓名: <asp:Label ID="UserCName" runat="server" /></td>
        <td>部门: <asp:Label ID="SZBM" runat="server" /></td>
        <td>职务: <asp:Label ID="DRZW" runat="server" /></td>
        <td>工号: <asp:Label ID="WorkId" runat="server" /></td>
        <td>MAC: <asp:Label ID="Mac" runat="server" /></td>
    </tr>
</table>
<table id="Group" runat="server" cellpadding="4">
    <tr><td>分组: <asp:Label ID="Label1" runat="server" /></td></tr>
    <tr><td>
        <asp:DataList ID="GroupMembers" runat="server" RepeatDirection="Horizontal">
            <ItemTemplate><%# Eval("CName") %></ItemTemplate>
        </asp:DataList>
    </td></tr>
</table>
<table id="All" runat="server" cellpadding="4">
    <tr><td>全部用户</td></tr>
</table>
