<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_SysManager2" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系统管理员</title>
    <script type="text/javascript">
        // The system administrators' group (4096): its members and the other users found by a key (Ajax GetUser); a row
        // selected, then 添加 (AddUser) or 删除 (DelUser), also by a double click.
        var selected = null, group = 4096;
        function MVItem(tr) { if (tr != selected) tr.style.backgroundColor = "#EEF3FB"; }
        function MOItem(tr) { if (tr != selected) tr.style.backgroundColor = ""; }
        function HLItem(tr) { if (selected) selected.style.backgroundColor = ""; selected = tr; tr.style.backgroundColor = "#C6D7F3"; }
        function list(div) {
            var r = UserManager_SysManager2.GetUser(document.getElementById("Key").value, group, div);
            document.getElementById(div).innerHTML = r.error ? "" : r.value;
        }
        function Refresh() { selected = null; list("MemberDIV"); list("AllUsrDIV"); }
        function change(method, div) {
            if (!selected || selected.parentNode.parentNode.parentNode.id != div) { alert("请先选择一个用户"); return; }
            var r = UserManager_SysManager2[method](group, parseInt(selected.getAttribute("Uid"), 10));
            if (r.value != "ok") alert(r.error ? r.error.Message : r.value); else Refresh();
        }
        function fAdd() { change("AddUser", "AllUsrDIV"); }
        function fDel() { change("DelUser", "MemberDIV"); }
    </script>
</head>
<body style="font-size:12px">
    <form id="FormGM" runat="server">
        查找 <input type="text" id="Key" onkeydown="if (event.keyCode == 13) { Refresh(); return false; }" />
        <input type="button" value="查找" onclick="Refresh();" />
        <table width="100%">
            <tr><th>系统管理员</th><th></th><th>用户</th></tr>
            <tr>
                <td width="45%" valign="top"><div id="MemberDIV" style="height:360px;overflow:auto;border:1px solid #999"></div></td>
                <td align="center"><input type="button" value="&lt; 添加" onclick="fAdd();" /><br /><br /><input type="button" value="删除 &gt;" onclick="fDel();" /></td>
                <td width="45%" valign="top"><div id="AllUsrDIV" style="height:360px;overflow:auto;border:1px solid #999"></div></td>
            </tr>
        </table>
    </form>
    <script type="text/javascript">Refresh();</script>
</body>
</html>
