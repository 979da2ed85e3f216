<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessModel_MailToList" %>
<html><head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>流程步骤</title></head>
<body>
<form id="form1" runat="server">
<asp:DataGrid ID="StepList" runat="server" AutoGenerateColumns="false" ShowHeader="false" GridLines="None">
<Columns>
<asp:BoundColumn DataField="Step" />
<asp:ButtonColumn Text="删除" CommandName="Delete" />
</Columns>
</asp:DataGrid>
</form>
</body></html>
