<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_CatalogName" %>
<asp:Label ID="CatName" runat="server" />
