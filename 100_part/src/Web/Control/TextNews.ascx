<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_TextNews" %>
<asp:Label ID="HtmlTable" runat="server" />
