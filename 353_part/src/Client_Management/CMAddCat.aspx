<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMAddCat" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加分类</title>
</head>
<body>
    <form id="Form1" runat="server">
        上级 <asp:Label ID="Subject" runat="server" /><br />
        名称 <input type="text" id="Text1" runat="server" />
        <input type="button" id="Button1" value="确定" runat="server" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
