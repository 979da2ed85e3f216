<%@ Page Language="C#" AutoEventWireup="false" Inherits="PromptInfo_PromptInfoService" %>
<html>
<head><title>文件提醒</title>
<script type="text/javascript">
function fGhzw(url, w, h) { window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes"); }
</script></head>
<body>
<form id="Form1" runat="server">
<table border="1" cellspacing="0" width="100%">
<tr><td>位置</td><td colspan="3"><asp:Label ID="Path" runat="server" /></td></tr>
<tr><td>标题</td><td colspan="3"><asp:Label ID="Subject" runat="server" /></td></tr>
<tr><td>作者</td><td><asp:Label ID="Author" runat="server" /></td><td>日期</td><td><asp:Label ID="FileDate" runat="server" /></td></tr>
<tr><td>主题词</td><td><asp:Label ID="Tag" runat="server" /></td><td>密级</td><td><asp:Label ID="MiJi" runat="server" /> <asp:Label ID="Emergency" runat="server" /></td></tr>
</table>
<table id="FileExt" runat="server" border="1" cellspacing="0" width="100%"><tr><td>附件
<asp:DataList ID="File_Ext_DL" runat="server"><ItemTemplate><%# Eval("HtmlSubject") %></ItemTemplate></asp:DataList></td></tr></table>
<p>提醒 <asp:LinkButton ID="LinkButton1" runat="server" Text="[刷新]" /> <asp:HyperLink ID="ReSet" runat="server" Text="[修改]" /></p>
<table border="1" cellspacing="0" width="100%">
<tr><td>周期</td><td><asp:Label ID="TXZQ" runat="server" /></td></tr>
<tr><td>开始</td><td><asp:Label ID="Stime" runat="server" /></td></tr>
<tr><td>结束</td><td><asp:Label ID="Etime" runat="server" /></td></tr>
<tr><td>短信</td><td><asp:Label ID="SMS" runat="server" /></td></tr>
<tr><td>内容</td><td><textarea id="DesC" runat="server" cols="50" rows="4" readonly="readonly"></textarea></td></tr>
<tr><td>处理</td><td><select id="Select1" runat="server"><option value="1">已阅,继续提醒</option><option value="2">暂不处理</option><option value="3">不再提醒</option></select></td></tr>
</table>
<asp:Button ID="Button1" runat="server" Text="确定" />
</form>
</body>
</html>
