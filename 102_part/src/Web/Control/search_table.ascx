<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_Search_Table" %>
<div style="<%= Divstyle %>">
    <input type="text" id="SearhKey" runat="server" style="<%= InputStyle %>" />
    <asp:ImageButton ID="IBOK" runat="server" AlternateText="检索" />
    <asp:ImageButton ID="IBC" runat="server" AlternateText="返回" />
</div>
