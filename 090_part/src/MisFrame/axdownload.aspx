<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_AxDownLoad" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>桌面工具</title>
</head>
<body>
    <form id="form1" runat="server">
        <span id="SPAN1" runat="server">桌面工具</span>
        <div id="Dowload" runat="server">下载桌面工具</div>
    </form>
</body>
</html>
