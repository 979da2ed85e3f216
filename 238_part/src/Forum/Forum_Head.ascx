<%@ Control Language="C#" AutoEventWireup="false" Inherits="Forum_Head" %>
<%@ Register Src="~/Forum/Find.ascx" TagPrefix="uc" TagName="Find" %>
<table width="100%" style="font-size:12px"><tr>
    <td id="TD1" runat="server"><%= Uname %></td>
    <td><div id="Div1" runat="server"><uc:Find ID="Find1" runat="server" /></div></td>
    <td><div id="Div2" runat="server"><span id="ReturnMain" runat="server"><a href="Forum_Main.aspx?SV=<%= ClsPub.SV %>&DB=<%= ClsPub.DB %>">返回论坛首页</a></span></div></td>
</tr></table>
