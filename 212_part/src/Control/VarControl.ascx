<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_VarControl" %>
<asp:Label ID="Label1" runat="server" />
