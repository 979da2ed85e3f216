<%@ Page Language="C#" AutoEventWireup="false" Inherits="PdfTest.getHttpInfo" %>
<html><body><form id="Form1" runat="server"></form></body></html>
