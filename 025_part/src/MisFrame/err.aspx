<%@ Page Language="C#" AutoEventWireup="false" Inherits="errm" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>提示</title>
</head>
<body>
    <form id="form1" runat="server">
        <div id="meg"><%= meg %></div>
        <asp:Button ID="Button2" runat="server" Text="返回" />
    </form>
</body>
</html>
