<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_ToArcBox" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>移入预归档</title>
    <base target="_self" />
</head>
<body>
    <form id="Form1" runat="server">
        将选中的条目移入预归档?
        <asp:Button ID="Button1" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
