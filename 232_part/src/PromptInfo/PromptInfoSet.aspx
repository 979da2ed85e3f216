<%@ Page Language="C#" AutoEventWireup="false" Inherits="PromptInfo_PromptInfoSet_" %>
<html>
<head id="Head1" runat="server"><title>文件提醒</title>
<script type="text/javascript">
function fGhzw(url, w, h) { window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes"); }
function showLog() { var d = document.getElementById("logdiv"), b = document.getElementById("logbutton");
  if (d.style.display == "none") { d.style.display = ""; b.innerHTML = "[隐藏]"; } else { d.style.display = "none"; b.innerHTML = "[显示]"; } }
// 确定: each recipient goes as 姓名#手机# (the page takes the entries of three parts or more; a name alone is none).
function SendTo() { var t = document.getElementById("TextArea1");
  t.value = t.value.split(",").map(function (s) { return s.split("#").length == 2 ? s + "#" : s; }).join(","); }
</script></head>
<body>
<form id="form1" runat="server">
<table border="1" cellspacing="0" width="100%">
<tr><td>位置</td><td colspan="3"><asp:Label ID="Path" runat="server" /></td></tr>
<tr><td>标题</td><td colspan="3"><asp:Label ID="Subject" runat="server" /></td></tr>
<tr><td>作者</td><td><asp:Label ID="Author" runat="server" /></td><td>日期</td><td><asp:Label ID="FileDate" runat="server" /></td></tr>
<tr><td>主题词</td><td><asp:Label ID="Tag" runat="server" /></td><td>密级</td><td><asp:Label ID="MiJi" runat="server" /> <asp:Label ID="Emergency" runat="server" /></td></tr>
<tr><td>附件</td><td colspan="3"><asp:DataList ID="File_Ext_DL" runat="server"><ItemTemplate><%# Eval("HtmlSubject") %></ItemTemplate></asp:DataList></td></tr>
</table>
<p>已设提醒 <a id="logbutton" runat="server" href="javascript:showLog()">[隐藏]</a> <asp:LinkButton ID="LinkButton1" runat="server" Text="[刷新]" /></p>
<div id="logdiv" runat="server">
<asp:DataList ID="Datalist2" runat="server">
<HeaderTemplate>提醒人 | 开始 | 结束 | 周期 | 操作</HeaderTemplate>
<ItemTemplate><%# GetUCname(Convert.ToInt32(Eval("AdminUID"))) %> | <%# GetDate(Eval("StartTime")) %> | <%# GetDate(Eval("EndTime")) %> | <%# GetZQ(Eval("Promint1").ToString()) %> | <%# SetString(Eval("ID").ToString(), Convert.ToInt32(Eval("Status")), Convert.ToDateTime(Eval("EndTime"))) %></ItemTemplate>
</asp:DataList>
</div>
<table border="1" cellspacing="0" width="100%">
<tr><td>提醒人(姓名#手机#,逗号分隔)</td><td><textarea id="TextArea1" runat="server" cols="50" rows="2"></textarea></td></tr>
<tr><td>提醒周期</td><td><select id="TXZQ" runat="server"><option value="9">仅提醒一次</option><option value="1">每天提醒</option><option value="2">每周提醒</option><option value="3">每月提醒</option><option value="4">每两月提醒</option><option value="5">每季提醒</option><option value="6">每年提醒</option></select></td></tr>
<tr><td>开始</td><td><input id="StDate" runat="server" type="text" /> <input id="StTime" runat="server" type="text" value="9:00" /></td></tr>
<tr><td>结束</td><td><input id="EndDate" runat="server" type="text" /> <input id="EndTime" runat="server" type="text" value="18:00" /></td></tr>
<tr><td>短信提醒</td><td><input id="SMS" runat="server" type="checkbox" /></td></tr>
<tr><td>提醒内容</td><td><textarea id="Des" runat="server" cols="50" rows="4"></textarea></td></tr>
</table>
<asp:Button ID="Button1" runat="server" Text="确定" OnClientClick="SendTo()" />
<input id="Button5" runat="server" type="button" value="返回" />
<input id="Button6" runat="server" type="button" value="关闭" onclick="window.close()" />
</form>
</body>
</html>
