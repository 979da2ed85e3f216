<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_RightPage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
