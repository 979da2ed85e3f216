<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_login" %>
<%@ Register TagPrefix="uc1" TagName="loginbox" Src="loginbox.ascx" %>
<%@ Register TagPrefix="uc1" TagName="info" Src="info.ascx" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>登录</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3><asp:Label ID="SysName" runat="server" /></h3>
        <uc1:loginbox ID="Loginbox1" runat="server" />
        <uc1:info ID="Info1" runat="server" />
    </form>
</body>
</html>
