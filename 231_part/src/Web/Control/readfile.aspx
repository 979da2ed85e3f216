<%@ Page Language="C#" AutoEventWireup="false" Inherits="Web_Control_ReadFile" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
        <div id="pagediv" runat="server"></div>
    </form>
</body>
</html>
