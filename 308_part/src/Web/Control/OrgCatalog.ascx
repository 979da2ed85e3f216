<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_OrgCatalog" %>
<asp:Label ID="OrgCat" runat="server" />
