<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMAddCmCat" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加客户</title>
</head>
<body>
    <form id="Form1" runat="server">
        客户名称 <input type="text" id="Subject" runat="server" /><br />
        地址 <input type="text" id="GeogId" runat="server" /><br />
        主题词 <input type="text" id="Tag" runat="server" /><br />
        联系人 <input type="text" id="Author" runat="server" /><br />
        电话 <input type="text" id="ZTC" runat="server" /><br />
        分类号 <input type="text" id="FLH" runat="server" /><br />
        描述 <textarea id="Des" runat="server"></textarea><br />
        <input type="button" id="ImageButton1" value="确定" runat="server" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
