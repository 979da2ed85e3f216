<%@ Page Language="C#" Inherits="Text_Default2" %>
<html><body><form id="form1" runat="server"></form></body></html>
