<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_MemberManage2" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>组成员管理</title>
    <script type="text/javascript" src="../ajax/common.ashx"></script>
    <script type="text/javascript" src="../ajax/UserManager_MemberManage2,Web.ashx"></script>
    <script type="text/javascript">
        // The rows of the two lists (GetUser's HTML): a click selects one, a double click adds or removes it.
        var selected = null;
        function MVItem(tr) { if (tr != selected) tr.style.backgroundColor = "#EEF3FB"; }
        function MOItem(tr) { if (tr != selected) tr.style.backgroundColor = ""; }
        function HLItem(tr) { if (selected) selected.style.backgroundColor = ""; selected = tr; tr.style.backgroundColor = "#C6D7F3"; }
        function group() { return parseInt(document.getElementById("GroupList").value, 10) || 0; }
        function list(div) {
            var r = UserManager_MemberManage2.GetUser(document.getElementById("Key").value, group(), div);
            document.getElementById(div).innerHTML = r.error ? "" : r.value;
        }
        function GroupChange() { selected = null; list("MemberDIV"); list("AllUsrDIV"); }
        function change(method, div) {
            if (!selected || selected.parentNode.parentNode.parentNode.id != div) { alert("请先选择一个对象"); return; }
            var r = UserManager_MemberManage2[method](group(), parseInt(selected.getAttribute("Uid"), 10));
            if (r.value != "ok") alert(r.error ? r.error.Message : r.value); else GroupChange();
        }
        function fAdd() { change("AddUser", "AllUsrDIV"); }
        function fDel() { change("DelUser", "MemberDIV"); }
        window.onload = GroupChange;
    </script>
</head>
<body>
    <form id="FormGM" runat="server">
        组 <asp:DropDownList ID="GroupList" runat="server" />
        查找 <input type="text" id="Key" onkeydown="if (event.keyCode == 13) { GroupChange(); return false; }" />
        <input type="button" value="查找" onclick="GroupChange();" />
        <table width="100%">
            <tr><th>组成员</th><th></th><th>用户和组</th></tr>
            <tr>
                <td width="45%" valign="top"><div id="MemberDIV" style="height:360px;overflow:auto;border:1px solid #999"></div></td>
                <td align="center"><input type="button" value="&lt; 添加" onclick="fAdd();" /><br /><br /><input type="button" value="删除 &gt;" onclick="fDel();" /></td>
                <td width="45%" valign="top"><div id="AllUsrDIV" style="height:360px;overflow:auto;border:1px solid #999"></div></td>
            </tr>
        </table>
    </form>
</body>
</html>
