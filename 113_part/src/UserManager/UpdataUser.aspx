<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_UpdataUser" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改用户</title>
</head>
<body>
    <form id="FrmUMger" runat="server">
    </form>
</body>
</html>
