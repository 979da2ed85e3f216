<%@ Page Language="C#" AutoEventWireup="false" Inherits="PropertyTest_oX_Print" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>打印统计</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="Label1" runat="server" /></h3>
        <div><asp:Label ID="Label2" runat="server" /> <asp:Label ID="Label3" runat="server" /></div>
        <asp:DataGrid ID="DataGrid1" runat="server" />
        <input type="button" value="打印" onclick="window.print()" />
    </form>
</body>
</html>
