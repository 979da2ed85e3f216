<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_LPEtotalPrint" %>
<%@ Register TagPrefix="uc1" TagName="LPEtotal_All" Src="~/MisFrame/LPEtotal_All.ascx" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>利用目的与效果统计</title>
</head>
<body onload="window.print()">
    <form id="form1" runat="server">
        <h3><asp:Label ID="Label1" runat="server" /></h3>
        <uc1:LPEtotal_All ID="LPEtotal_All1" runat="server" />
    </form>
</body>
</html>
