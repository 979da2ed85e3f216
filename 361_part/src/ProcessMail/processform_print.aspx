<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessForm_Print" %>
<%@ Register Src="~/ProcessMail/ProcessForm.ascx" TagPrefix="uc1" TagName="ProcessForm" %>
<html><head><title>打印表单</title></head>
<body>
<form id="form1" runat="server">
<uc1:ProcessForm ID="ProcessForm1" runat="server" />
</form>
</body></html>
