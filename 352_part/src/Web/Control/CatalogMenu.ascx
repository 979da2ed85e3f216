<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_CatalogMenu" %>
<asp:Label ID="Html" runat="server" />
