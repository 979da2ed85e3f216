<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMTelLog" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>客户信息</title>
</head>
<body>
    <form id="Form1" runat="server">
        客户名称 <input type="text" id="Text5" runat="server" /><br />
        联系人 <input type="text" id="Text1" runat="server" /><br />
        电话 <input type="text" id="Text3" runat="server" /><br />
        分类号 <input type="text" id="Text4" runat="server" /><br />
        地址 <input type="text" id="Text6" runat="server" /><br />
        备注 <input type="text" id="Text2" runat="server" /><br />
        <input type="button" value="关闭" onclick="window.close()" />
    </form>
</body>
</html>
