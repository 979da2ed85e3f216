<%@ Page Language="C#" AutoEventWireup="false" Inherits="Text_Default4" %>
<html><body><form id="form1" runat="server"></form></body></html>
