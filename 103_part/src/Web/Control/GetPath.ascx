<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_GetPath" %>
<asp:Label ID="Path" runat="server" />
