<%@ Page Language="C#" AutoEventWireup="false" Inherits="Filelist_Org" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>组织机构</title>
</head>
<body>
    <form id="Form1" runat="server">
        <div><b><asp:Label ID="Cat_Name" runat="server" /></b></div>
        <div><asp:Label ID="PageNo_Text_1" runat="server" /></div>
        <asp:DataList ID="DataListArt" runat="server" Width="100%">
            <ItemTemplate>
                <div class="subject"><%# Eval("Html_Subject") %> <span class="path"><%# GetPath(Convert.ToInt32(Eval("ID"))) %></span></div>
                <div class="text"><%# GetFileText(Convert.ToInt32(Eval("ID")), Eval("Subject").ToString()) %></div>
            </ItemTemplate>
        </asp:DataList>
        <div><asp:Label ID="PageNo_Text_2" runat="server" /></div>
        <span id="Span1" runat="server"></span>
    </form>
</body>
</html>
