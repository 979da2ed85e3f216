<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailAgent" %>
<html>
<head><title>邮件代理</title>
<script type="text/javascript">
    // Set: a delegation stands (the cancel button shows); not set: none.
    function CheckSet(set) { document.getElementById("Button2").style.display = set ? "" : "none"; }
</script>
</head>
<body>
<form id="Form1" runat="server">
<table>
<tr><td>代理人</td><td><input id="Text1" type="text" runat="server" /></td></tr>
<tr><td>开始</td><td><input id="BTime" type="text" runat="server" /> <input id="Text2" type="text" runat="server" /></td></tr>
<tr><td>结束</td><td><input id="ETime" type="text" runat="server" /> <input id="Text3" type="text" runat="server" /></td></tr>
<tr><td>说明</td><td><input id="Meg" type="text" runat="server" /></td></tr>
</table>
<input id="Button1" type="button" value="设置代理" runat="server" />
<asp:Button ID="Button2" runat="server" Text="取消代理" style="display:none" />
<asp:Label ID="Label1" runat="server" />
</form>
</body>
</html>
