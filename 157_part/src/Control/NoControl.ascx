<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_NoControl" %>
<asp:Label ID="Label1" runat="server" />
