<%@ Page Language="C#" Inherits="ChatNew_Link" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>在线交谈</title>
    <style type="text/css">body { font-size: 12px; }</style>
</head>
<body>
    <p id="Message" runat="server"></p>
</body>
</html>
