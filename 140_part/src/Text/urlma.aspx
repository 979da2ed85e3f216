<%@ Page Language="C#" Inherits="Text_UrlMa" %>
<html><body><form id="form1" runat="server">
<textarea id="TextArea1" runat="server"></textarea>
<asp:Button ID="Button1" runat="server" Text="Button" OnClick="Button1_Click" />
<asp:Label ID="Label1" runat="server" />
</form></body></html>
