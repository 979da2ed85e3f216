<%@ Page Language="C#" AutoEventWireup="false" Inherits="PromptInfo_PromptSet" %>
<html>
<head><title>修改提醒</title>
<script type="text/javascript">
function ShowPhone(c) { document.getElementById("SPPone").style.display = c.checked ? "" : "none"; }
</script></head>
<body>
<form id="Form1" runat="server">
<table border="1" cellspacing="0" width="100%">
<tr><td>提醒人</td><td><input id="text1" runat="server" type="text" /> <input id="Button2" runat="server" type="button" value="..." style="display:none" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="text1" ErrorMessage="*" EnableClientScript="false" /></td></tr>
<tr><td>提醒周期</td><td><select id="TXZQ" runat="server"><option value="9">仅提醒一次</option><option value="1">每天提醒</option><option value="2">每周提醒</option><option value="3">每月提醒</option><option value="4">每两月提醒</option><option value="5">每季提醒</option><option value="6">每年提醒</option></select></td></tr>
<tr><td>开始</td><td><input id="StDate" runat="server" type="text" /> <input id="StTime" runat="server" type="text" /></td></tr>
<tr><td>结束</td><td><input id="EndDate" runat="server" type="text" /> <input id="EndTime" runat="server" type="text" /></td></tr>
<tr><td>短信提醒</td><td><input id="SMS" runat="server" type="checkbox" onclick="ShowPhone(this)" /></td></tr>
<tr id="SPPone" runat="server" style="display:none"><td><span id="Span1" runat="server">手机</span></td><td><input id="Phone" runat="server" type="text" /></td></tr>
<tr><td>提醒内容</td><td><textarea id="Des" runat="server" cols="40" rows="4"></textarea></td></tr>
</table>
<asp:Button ID="Button1" runat="server" Text="确定" />
<input id="Button6" runat="server" type="button" value="关闭" onclick="window.close()" />
</form>
</body>
</html>
