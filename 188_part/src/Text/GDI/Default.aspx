<%@ Page Language="C#" AutoEventWireup="false" Inherits="Text_GDI_Default" %>
<html><body><form id="form1" runat="server"><asp:Image ID="Image1" runat="server" /></form></body></html>
