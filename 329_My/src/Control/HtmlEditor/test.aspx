<%@ Page Language="C#" AutoEventWireup="false" Inherits="Control_HtmlEditor_test" %>
<html><body><form id="form1" runat="server"></form></body></html>
