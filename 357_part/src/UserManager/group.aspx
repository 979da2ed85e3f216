<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_Group" %>
<%@ Register Src="~/Control/UserTree/UserGTree.ascx" TagPrefix="uc" TagName="UserGTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户组管理</title>
    <script type="text/javascript">
        // Left the groups (UserGTree1), right the users and groups (UserGTree2). 添加 puts the one picked on the right into the
        // group picked on the left (at its end), or after the member picked there (AddMembers); a right click on the left
        // gives 新建组, 修改, 移出组 (052's usergroup.aspx in the frame below, DelMembers).
        var Now1 = null, Now2 = null;
        function El(id) { return document.getElementById(id); }
        function Uid(obj) { return parseInt(obj.getAttribute("Uid"), 10); }
        // The group an element of the tree is listed in: the group whose [+] opened it, 0 at the top.
        function ParentUid(obj) { var sub = obj.parentNode.parentNode, a = sub.parentNode.querySelector("a[Uid]"); return sub.id ? 0 : Uid(a); }
        function Show(id, obj) { El(id).textContent = obj ? obj.getAttribute("CName") : ""; }
        function SetNowNode_UserGTree1(obj) { Now1 = obj; Show("Now1", obj); }
        function SetNowNode_UserGTree2(obj) { Now2 = obj; Show("Now2", obj); }
        function fAdd() {
            if (!Now1 || !Now2) { alert("请先在左边选择组或成员,在右边选择用户"); return; }
            var group = Now1.getAttribute("IsMember") == "1", pid = group ? Uid(Now1) : ParentUid(Now1);
            if (pid == 0) { alert("请选择一个组"); return; }
            var r = UserManager_Group.AddMembers(pid, group ? pid : Uid(Now1), Uid(Now2), "");
            if (r.error) alert(r.error.Message); else GetAllTree_UserGTree1();
        }
        function Newmenu(obj) {
            var m = El("Menu"), r = obj.getBoundingClientRect();
            m.style.left = r.left + "px"; m.style.top = (r.bottom + window.scrollY) + "px"; m.style.display = "";
        }
        function MenuClick(what) {
            El("Menu").style.display = "none";
            if (!Now1) return;
            var group = Now1.getAttribute("IsMember") == "1";
            if (what == "new") Open("usergroup.aspx?action=0&pid=" + (group ? Uid(Now1) : ParentUid(Now1)));
            if (what == "edit") Open("usergroup.aspx?UID=" + Uid(Now1) + "&UsrN=" + encodeURIComponent(Now1.getAttribute("CName")) + "&action=2");
            if (what == "del") {
                var pid = ParentUid(Now1);
                if (pid == 0) { alert("它不在任何组中"); return; }
                if (!confirm("确认将 " + Now1.getAttribute("CName") + " 移出组?")) return;
                var r = UserManager_Group.DelMembers(pid, Uid(Now1));
                if (r.error) alert(r.error.Message); else GetAllTree_UserGTree1();
            }
        }
        function Open(url) { El("Win").style.display = ""; El("WinFrame").src = url; }
        // Called by 052's answer in the frame: the tree read again (at the group given), the frame closed.
        function FlashHide_UserGTree1(pid) { GetAllTree_UserGTree1(); }
        function GetAllTree_UserGTree1() { Now1 = null; Show("Now1", null); UserGTree1.All(); }
        function closeWin() { El("Win").style.display = "none"; El("WinFrame").src = "about:blank"; }
    </script>
</head>
<body style="font-size:12px" onclick="El('Menu').style.display='none'">
    <form id="GroupForm" runat="server">
        <table width="100%">
            <tr>
                <td width="45%" valign="top">组 <input type="button" id="allTree" runat="server" value="刷新" onclick="GetAllTree_UserGTree1();" />
                    <uc:UserGTree ID="UserGTree1" runat="server" /></td>
                <td align="center">选中: <span id="Now1"></span><br /><input type="button" value="&lt; 添加" onclick="fAdd();" /><br /><span id="Now2"></span></td>
                <td width="45%" valign="top">用户和组<uc:UserGTree ID="UserGTree2" runat="server" /></td>
            </tr>
        </table>
        <div id="Menu" style="display:none;position:absolute;background:#fff;border:1px solid #888;padding:2px 8px">
            <a href="javascript:void(0)" onclick="MenuClick('new')">新建组</a><br />
            <a href="javascript:void(0)" onclick="MenuClick('edit')">修改</a><br />
            <a href="javascript:void(0)" onclick="MenuClick('del')">移出组</a>
        </div>
        <div id="Win" style="display:none;border:1px solid #888"><iframe id="WinFrame" width="100%" height="360" frameborder="0"></iframe></div>
    </form>
</body>
</html>
