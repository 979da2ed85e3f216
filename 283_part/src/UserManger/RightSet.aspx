<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManger_RightSet" %>
<%@ Register Src="~/Control/UserTree/UserTree.ascx" TagPrefix="uc" TagName="UserTree" %>
<%@ Register Src="~/Control/UserTree/UserGTree.ascx" TagPrefix="uc" TagName="UserGTree" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>权限设置</title>
    <script type="text/javascript">
        // Left: the users and groups with rights on the entry (UserTree1); a click shows the right (getRight: bits#security
        // level) and makes it the one 取消授权 takes away (UsrId). Right: the users and groups (UserGTree2); a click puts
        // one in the list to grant (ckb), which 授权 gives the rights ticked (RightCode) and the security level (SecC_Selb).
        var focused = null;
        function El(id) { return document.getElementById(id); }
        function Bits() { return document.getElementsByName("rbit"); }
        function SetBits(code) { var b = Bits(); for (var i = 0; i < b.length; i++) b[i].checked = (code & parseInt(b[i].value, 10)) != 0; }
        function CleanChecked(all) { if (all) SetBits(0); El("Role_Selb").selectedIndex = 0; }
        function RoleChange() { var v = El("Role_Selb").value; if (v != "") SetBits(parseInt(v, 10)); }
        function TotalRight() { var b = Bits(), t = 0; for (var i = 0; i < b.length; i++) if (b[i].checked) t += parseInt(b[i].value, 10); return t; }
        function OverItem(el) { if (el != focused) el.style.backgroundColor = "#EEF3FB"; }
        function OutItem(el) { if (el != focused) el.style.backgroundColor = ""; }
        function FocusItem(el) { if (focused) focused.style.backgroundColor = ""; focused = el; el.style.backgroundColor = "#C6D7F3"; }
        function ClickItem(el) {
            var uid = el.getAttribute("Uid") || el.getAttribute("uid");
            if (el.closest && el.closest("#SelDiv, [id$='UserGTree2_UserDiv'], #GTreeCell")) {
                if (!El("ckb" + uid)) El("SelDiv").insertAdjacentHTML("beforeend", "<div><input type='checkbox' name='ckb' checked id='ckb" + uid + "' value='" + uid + "' />" + (el.getAttribute("CName") || el.textContent) + "</div>");
                return;
            }
            El("UsrId").value = uid;
            var r = UserManger_RightSet.getRight(parseInt(uid, 10));
            if (r.value) { var p = r.value.split("#"); SetBits(parseInt(p[0], 10)); El("SecC_Selb").value = p[1]; }
        }
        function Grant() {
            if (!document.querySelector("input[name=ckb]:checked")) { alert("请先选择要授权的用户"); return false; }
            El("RightCode").value = TotalRight(); return true;
        }
        function Revoke() {
            if (El("UsrId").value == "") { alert("请先选择已授权的用户"); return false; }
            return confirm("确认取消该用户的权限?");
        }
    </script>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <div>位置: <asp:Label ID="lbl_Path" runat="server" /></div>
        <table width="100%">
            <tr>
                <td width="40%" valign="top">已授权<uc:UserTree ID="UserTree1" runat="server" /></td>
                <td width="20%" valign="top">
                    角色 <select id="Role_Selb" runat="server" onchange="RoleChange();"></select><br />
                    <label><input type="checkbox" name="rbit" value="4" />读取</label><br />
                    <label><input type="checkbox" name="rbit" value="8" />修改</label><br />
                    <label><input type="checkbox" name="rbit" value="32" />新建文件</label><br />
                    <label><input type="checkbox" name="rbit" value="256" />新建目录</label><br />
                    <label><input type="checkbox" name="rbit" value="512" />删除</label><br />
                    <label><input type="checkbox" name="rbit" value="1024" />借阅</label><br />
                    <label><input type="checkbox" name="rbit" value="2048" />管理</label><br />
                    <label><input type="checkbox" name="rbit" value="8192" />附加属性读</label><br />
                    <label><input type="checkbox" name="rbit" value="16384" />附加属性写</label><br />
                    密级 <select id="SecC_Selb" runat="server"></select><br />
                    待授权<div id="SelDiv"></div>
                    <input type="button" id="Button1" runat="server" value="授权" onclick="if (!Grant()) return;" />
                    <input type="button" id="Button2" runat="server" value="取消授权" onclick="if (!Revoke()) return;" />
                    <input type="hidden" id="UsrId" runat="server" />
                    <input type="hidden" id="RightCode" runat="server" />
                </td>
                <td width="40%" valign="top" id="GTreeCell"><uc:UserGTree ID="UserGTree2" runat="server" /></td>
            </tr>
        </table>
    </form>
</body>
</html>
