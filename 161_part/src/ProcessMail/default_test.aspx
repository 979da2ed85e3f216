<%@ Page Language="C#" Inherits="ProcessMail_Default_Test" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>test</title></head>
<body><form id="form1" runat="server"></form></body>
</html>
