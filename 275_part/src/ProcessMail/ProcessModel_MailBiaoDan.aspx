<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailBiaoDan" %>
<html><head><title>表单</title>
<script type="text/javascript">var PMID = <%=PmID%>;</script></head>
<body>
<form id="form1" runat="server">
<input id="EditPro" runat="server" type="button" value="编辑表单" onclick="window.open('processmail_bdedit.aspx?PMID=' + PMID)" />
<input id="AddPro" runat="server" type="button" value="上传表单" onclick="window.open('ProcessMail_BDnew.aspx?PMID=' + PMID);" />
<br /><iframe id="MailBiaoDan" name="MailBiaoDan" runat="server" width="100%" height="400" frameborder="0"></iframe>
</form>
</body></html>
