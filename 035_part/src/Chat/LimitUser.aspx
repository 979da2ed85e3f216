<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_LimitUser" %>
<%@ Register Src="~/Control/UserTree/UserTree.ascx" TagPrefix="uc" TagName="UserTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择用户</title>
    <script type="text/javascript">
        // The room's users (left: one picked, to remove: UsrId, CName) and everyone (right: ticked, to add: their boxes
        // ckb and, in the same order, their names in CName).
        // The rows (142) carry the user as their attributes Uid and CName.
        function setUid(tr) { document.getElementById("UsrId").value = tr.getAttribute("Uid"); document.getElementById("CName").value = tr.getAttribute("CName"); }
        function setName(tr) {
            setTimeout(function () {
                var names = [], boxes = document.getElementsByName("ckb");
                for (var i = 0; i < boxes.length; i++) if (boxes[i].checked) names.push(boxes[i].closest("tr").CName);
                document.getElementById("CName").value = names.join(",");
                document.getElementById("USR_Seled").value = names.join(",");
            }, 0);
        }
        function ClickItem(tr) {
            var rows = tr.parentNode.getElementsByTagName("tr");
            for (var i = 0; i < rows.length; i++) if (rows[i] != tr && !rows[i].querySelector("input:checked")) rows[i].style.backgroundColor = "";
            tr.style.backgroundColor = "#C6D7F3";
            document.getElementById("USR_Alt").value = tr.getAttribute("CName");
        }
    </script>
</head>
<body>
    <form id="from1" runat="server">
        <table>
            <tr><th>已选用户</th><th></th><th>所有用户</th></tr>
            <tr>
                <td valign="top"><uc:UserTree ID="UserTree1" runat="server" /></td>
                <td valign="middle">
                    <input type="button" id="Button1" runat="server" value="&lt;&lt;添加" onserverclick="Button1_ServerClick1" /><br />
                    <input type="button" id="Button2" runat="server" value="删除&gt;&gt;" onserverclick="Button2_ServerClick" />
                </td>
                <td valign="top"><uc:UserTree ID="UserTree2" runat="server" /></td>
            </tr>
        </table>
        <input type="text" id="USR_Seled" runat="server" readonly="readonly" />
        <input type="text" id="USR_Alt" runat="server" readonly="readonly" />
        <input type="hidden" id="CName" runat="server" />
        <input type="hidden" id="UsrId" runat="server" />
        <input type="button" value="确定" onclick="window.close()" />
    </form>
</body>
</html>
