<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_DateBook" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title></title></head>
<body style="font-size:12px">
    <span id="Time" runat="server"></span> <span id="Name" runat="server"></span> <span id="bumen" runat="server"></span>
</body>
</html>
