<%@ Page Language="C#" AutoEventWireup="false" ValidateRequest="false" Inherits="dorleRex.Exam.GetPageHtml" %>
<html><body><form id="aspNetBuffer" runat="server">
<asp:TextBox ID="UrlText" runat="server" Columns="60" />
<asp:Button ID="WebClientButton" runat="server" Text="WebClient" OnClick="WebClientButton_Click1" />
<asp:Button ID="WebRequestButton" runat="server" Text="WebRequest" OnClick="WebRequestButton_Click1" />
<asp:Button ID="GetText" runat="server" Text="GetText" OnClick="GetText_Click1" /><br />
<asp:TextBox ID="ContentHtml" runat="server" TextMode="MultiLine" Rows="20" Columns="100" />
</form></body></html>
