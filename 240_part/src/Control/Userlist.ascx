<%@ Control Language="C#" AutoEventWireup="false" Inherits="Control_Userlist" %>
<%-- The users of idv: a box to tick (ShowCHK), the icon by MEMTYPE, name and mobile, department and title; TBJS runs on a row's click. --%>
<asp:DataList ID="Datalist1" runat="server" Width="100%" style="font-size:12px">
    <HeaderTemplate><table width="100%"><tr><td width="20" style="<%# _sChK %>"></td><td width="50%">姓名</td><td>部门</td></tr></table></HeaderTemplate>
    <ItemTemplate>
        <table width="100%" onclick="<%# TBJS %>" Uid="<%# Eval("UID") %>" CName="<%# Server.HtmlEncode((string)Eval("CNAME")) %>" Phone="<%# Server.HtmlEncode((string)Eval("YDDH")) %>" style="border-bottom:1px solid #ccc">
            <tr>
                <td width="20" style="<%# _sChK %>"><input type="checkbox" name="ckb" value="<%# Eval("UID") %>" /></td>
                <td width="50%"><%# Eval("IMG") %><%# Eval("Column1") %></td>
                <td style="color:#808080"><%# Eval("Column2") %></td>
            </tr>
        </table>
    </ItemTemplate>
</asp:DataList>
