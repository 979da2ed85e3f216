<%@ Page Language="C#" AutoEventWireup="false" Inherits="Text_Default5" %>
<html><body><form id="form1" runat="server">
<asp:TextBox ID="TextBox1" runat="server" /><asp:Button ID="Button1" runat="server" Text="Button" />
<asp:DataList ID="DataList1" runat="server" /><div id="ReadFile1" runat="server"></div>
</form></body></html>
