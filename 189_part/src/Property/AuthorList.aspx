<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_AuthorList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>责任者</title>
    <base target="_self" />
</head>
<body>
    <form id="Form1" runat="server">
        <asp:DropDownList ID="DropDL" runat="server" />
        <asp:Button ID="butSubmit" runat="server" Text="确定" />
    </form>
</body>
</html>
