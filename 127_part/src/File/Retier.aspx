<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_ReTier" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>数据整理</title>
    <base target="_self" />
</head>
<body>
    <form id="Form1" runat="server">
        <div id="s1">重建当前数据库的层次索引.</div>
        <asp:Button ID="Button1" runat="server" Text="开始整理" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
