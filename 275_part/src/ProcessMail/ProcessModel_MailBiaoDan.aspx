<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailBiaoDan" %>
<html><head><title>表单</title>
<script type="text/javascript">var PMID = <%=PmID%>;
// 145's upload dialog in a window of its own; once it closes, the form is shown again.
function Upload() { var w = window.open('ProcessMail_BDnew.aspx?PMID=' + PMID), t = setInterval(function () { if (w.closed) { clearInterval(t); form1.submit(); } }, 500); }
</script></head>
<body>
<form id="form1" runat="server">
<input id="EditPro" runat="server" type="button" value="编辑表单" onclick="window.open('processmail_bdedit.aspx?PMID=' + PMID)" />
<input id="AddPro" runat="server" type="button" value="上传表单" onclick="Upload()" />
<br /><iframe id="MailBiaoDan" name="MailBiaoDan" runat="server" width="100%" height="400" frameborder="0"></iframe>
</form>
</body></html>
