<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_CheackIn_Tool" %>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
