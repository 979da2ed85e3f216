<%@ Page Language="C#" AutoEventWireup="false" Inherits="Text_Default" %>
<html><body><form id="form1" runat="server"></form></body></html>
