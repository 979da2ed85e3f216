<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_ReadFileList" %>
<asp:Label ID="HtmlTable" runat="server" />
