<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_Download" %>
<html>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
