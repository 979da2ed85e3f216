<%@ Page Language="C#" AutoEventWireup="false" Inherits="Web_ActionPage" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>提交</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
    <img id="Img" runat="server" alt="" /> <asp:Label ID="Label1" runat="server" />
</form>
</body>
</html>
