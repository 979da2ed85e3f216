<%@ Page Language="C#" AutoEventWireup="false" Inherits="validate" %>
<html>
<body>
    <form id="Form1" runat="server"></form>
</body>
</html>
