<%@ Control Language="C#" AutoEventWireup="false" Inherits="Find" %>
<input type="text" id="Key" runat="server" /> <input type="button" id="Search" runat="server" value="搜索" />
