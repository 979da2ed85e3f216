<%@ Page Language="C#" AutoEventWireup="false" Inherits="blog_ExchangeZone" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>交流区</title>
</head>
<body style="font-size:12px">
<form id="Form1" runat="server">
    <asp:Label ID="NameText" runat="server" /> <asp:LinkButton ID="ReToBlog" runat="server">返回</asp:LinkButton>
    <h4><asp:Label ID="Cat_Name" runat="server" /></h4>
    <asp:DataList ID="DataListZone" runat="server">
        <ItemTemplate><a href="ZoneMain.aspx?CID=<%# Eval("ID") %>"><%# HttpUtility.HtmlEncode(Eval("Subject").ToString()) %></a> <%# System.Convert.ToDateTime(Eval("FileDate")).ToShortDateString() %></ItemTemplate>
    </asp:DataList>
</form>
</body>
</html>
