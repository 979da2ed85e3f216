<%@ Control Language="C#" AutoEventWireup="false" Inherits="Find1" %>
<span id="Find" runat="server">
    <input type="text" id="Findtext" runat="server" value="请输入关键词" onfocus="if(this.value=='请输入关键词')this.value='';" />
    <input type="submit" id="TempFind" runat="server" value="检索" />
</span>
