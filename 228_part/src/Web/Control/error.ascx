<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_Error" %>
<asp:Label ID="Meg" runat="server" />
