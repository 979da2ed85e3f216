<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_Seachl" %>
<div>
    <input type="text" id="searchKey" runat="server" />
    近<input type="text" id="SearchYear" runat="server" value="0" size="2" />年(0: 按日期)
    从<input type="text" id="Text2" runat="server" />到<input type="text" id="Text3" runat="server" />
    <input type="checkbox" id="category" runat="server" checked />目录
    <input type="checkbox" id="entry" runat="server" checked />条目
    <input type="checkbox" id="fulltext" runat="server" />全文
    <input type="checkbox" id="AnxAtr" runat="server" />其他字段
    <input type="checkbox" id="onlyArchive" runat="server" />只查归档
    <input type="checkbox" id="onlyNOArchive" runat="server" />只查未归档
    <asp:ImageButton ID="ImageButton1" runat="server" AlternateText="检索" />
    <asp:ImageButton ID="ImageButton2" runat="server" AlternateText="重置" />
</div>
