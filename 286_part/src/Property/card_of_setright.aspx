<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Of_SetRight" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>附加属性授权</title>
    <base target="_self" />
    <script type="text/javascript">
        var boxes = ["CBox1", "CBox2", "CBox3", "CBox4"], rids = [0, 1, 2, 4];
        // The boxes show a right (0, 1, 2, 4): its one box.
        function showRight(rid) {
            for (var i = 0; i < 4; i++) document.getElementById(boxes[i]).checked = rids[i] == rid;
        }
        // A user with a right picked: his right in the boxes.
        function Hrchange(v) { document.getElementById("td_Check").disabled = false; showRight(parseInt(v.split("*")[1], 10)); }
        // A box clicked: the picked user's right becomes rid.
        function fCheckBox(cb, rid) {
            var sel = document.getElementById("SelHasRight");
            if (sel.selectedIndex < 0) { cb.checked = !cb.checked; return; }
            var o = sel.options[sel.selectedIndex], v = o.value.split("*");
            o.value = v[0] + "*" + rid + "*" + v[2];
            showRight(rid);
        }
        // 确定: every user's right goes back (uid*rid*id|...).
        function upSubmit() {
            var sel = document.getElementById("SelHasRight"), s = "";
            for (var i = 0; i < sel.options.length; i++) s += sel.options[i].value + "|";
            if (s == "") { window.close(); return; }
            document.getElementById("UpVal").value = s;
            document.getElementById("FormOt").submit();
        }
    </script>
</head>
<body style="font-size: 12px">
    <form id="FormOt" runat="server">
        <input type="hidden" id="UpVal" runat="server" />
        <asp:TextBox ID="txtFind" runat="server" /><asp:Button ID="butFind" runat="server" Text="查找" />
        <table>
            <tr>
                <td>用户<br /><select id="SelChoseUser" runat="server" size="12" style="width: 180px"></select></td>
                <td><asp:Button ID="butAddItem" runat="server" Text="添加" /><br /><br /><asp:Button ID="butDelItem" runat="server" Text="删除" /></td>
                <td>有权限的用户<br /><select id="SelHasRight" runat="server" size="12" style="width: 180px"></select></td>
                <td id="td_Check" runat="server">
                    <asp:CheckBox ID="CBox1" runat="server" Text="只读" /><br />
                    <asp:CheckBox ID="CBox2" runat="server" Text="可写" /><br />
                    <asp:CheckBox ID="CBox3" runat="server" Text="追加" /><br />
                    <asp:CheckBox ID="CBox4" runat="server" Text="修改" />
                </td>
            </tr>
        </table>
        <input type="button" value="确定" onclick="upSubmit()" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
