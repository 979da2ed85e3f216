<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Mu" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>显示样式</title>
    <base target="_self" />
    <script type="text/javascript">
        var M, cid = /[?&]CID=(\d+)/i.exec(location.search)[1], disp = [], cur = 0;
        function $(id) { return document.getElementById(id); }
        function fill(s, rows) { s.options.length = 0; for (var i = 0; i < rows.length; i++) s.add(new Option(rows[i].text, rows[i].value)); }
        // The entry's path, the fields to pick (standard, extra) and its display styles of the type checked.
        function init() {
            M = Property_Card_Mu;
            $("tdPath").innerText = M.GetPath(cid).value;
            fill($("lBZ"), M.GetListBZ(cid).value.Rows);
            fill($("lOF"), M.GetListOF(cid).value.Rows);
            Pageload();
        }
        function type() {
            var t = { Rb_catelog: "#", Rb_folder: "#Folder", Rb_Archive: "#Archive", Rb_file: "." };
            for (var k in t) if ($(k).checked) return t[k];
            return "";
        }
        function Pageload() {
            disp = M.GetDisp(cid, type()).value.Rows;
            var t = $("tDisp"), h = "";
            for (var i = 0; i < disp.length; i++)
                h += "<tr onclick='pick(" + i + ")' style='cursor:pointer'><td>" + (disp[i].ID > 0 ? (disp[i].CID == cid ? "本条" : "上级" + disp[i].CID) : "默认") +
                     "</td><td>" + (disp[i].DispName || disp[i].FieldName).replace(/</g, "&lt;") + "</td></tr>";
            t.innerHTML = "<table border='1' style='border-collapse:collapse'>" + h + "</table>";
            pick(0);
        }
        // A style picked: its fields into the chosen list, under their names.
        function pick(i) {
            var d = disp[i], f = d ? d.FieldName.split(",") : [], n = d && d.DispName ? d.DispName.split(",") : [], s = $("lSel");
            cur = d && d.CID == cid ? d.ID : 0;
            s.options.length = 0;
            for (var j = 0; j < f.length; j++) if (f[j]) s.add(new Option(n[j] || name(f[j]), f[j]));
            $("Ser0").checked = d ? d.SorO % 10 == 1 : false;
        }
        // A standard field's name as the list gives it ("name-field"), else the field itself.
        function name(f) { var o = $("lBZ").options; for (var i = 0; i < o.length; i++) if (o[i].value == f) return o[i].text.split("-")[0]; return f; }
        function addField(from) {
            var o = $(from).options, s = $("lSel").options;
            for (var i = 0; i < o.length; i++) {
                if (!o[i].selected) continue;
                for (var j = 0; j < s.length && s[j].value != o[i].value; j++);
                if (j == s.length) $("lSel").add(new Option(from == "lBZ" ? name(o[i].value) : o[i].text, o[i].value));
            }
        }
        function dropField() { var s = $("lSel"); if (s.selectedIndex >= 0) s.remove(s.selectedIndex); }
        function SetName() { $("newName").disabled = !$("Ser0").checked; }
        function rename() { var s = $("lSel"); if (s.selectedIndex >= 0 && $("newName").value) s.options[s.selectedIndex].text = $("newName").value; }
        function chosen() {
            var o = $("lSel").options, f = [], n = [];
            for (var i = 0; i < o.length; i++) { f.push(o[i].value); n.push(o[i].text); }
            return { f: f.join(","), n: n.join(","), s: $("Ser0").checked ? 1 : 0 };
        }
        // Saved as this entry's style (changed when it has its own), or as its parent's.
        function save(parent) {
            var c = chosen();
            if (parent) M.AddDisp_Pr(cid, c.f, c.n, 0, c.s);
            else if (cur > 0) M.EditDisp(cur, cid, c.f, c.n, 0, c.s);
            else M.AddDisp(cid, c.f, c.n, 0, c.s);
            Pageload();
        }
        function delDisp() { if (cur > 0) { M.DelDisp(cur); Pageload(); } }
        // The extra fields: edited in their dialog, or taken from another entry (the right to change them first).
        function editOF() { showModalDialog("card_of_zymb.aspx?CID=" + cid, window, "dialogWidth:480px;dialogHeight:360px"); fill($("lOF"), M.GetListOF(cid).value.Rows); }
        function fromOF() {
            if (!M.OFtao_right(cid).value) { alert("没有修改附加字段的权限"); return; }
            M.Chanfrom_Of(parseInt($("fromID").value, 10) || 0, cid);
            fill($("lOF"), M.GetListOF(cid).value.Rows);
        }
    </script>
</head>
<body style="font-size: 12px" onload="init()">
    <form id="CardMu" runat="server">
        <div>位置: <span id="tdPath"></span></div>
        <div>
            <asp:RadioButton ID="Rb_self" runat="server" GroupName="Rb" Text="本条" />
            <asp:RadioButton ID="Rb_file" runat="server" GroupName="Rb" Text="文件" />
            <asp:RadioButton ID="Rb_Archive" runat="server" GroupName="Rb" Text="案卷" />
            <asp:RadioButton ID="Rb_folder" runat="server" GroupName="Rb" Text="文件夹" />
            <asp:RadioButton ID="Rb_catelog" runat="server" GroupName="Rb" Text="类目" />
        </div>
        <div id="tDisp"></div>
        <table>
            <tr><td>标准字段<br /><select id="lBZ" multiple="multiple" size="10" style="width: 150px"></select></td>
                <td><input type="button" value="&gt;" onclick="addField('lBZ')" /></td>
                <td rowspan="2">显示字段<br /><select id="lSel" size="16" style="width: 150px"></select><br />
                    <input type="button" value="移去" onclick="dropField()" />
                    <asp:CheckBox ID="Ser0" runat="server" Text="自定名称" />
                    <input type="text" id="newName" disabled="disabled" size="8" /><input type="button" value="改名" onclick="rename()" /></td></tr>
            <tr><td>附加字段<br /><select id="lOF" multiple="multiple" size="5" style="width: 150px"></select><br />
                    <input type="button" value="编辑附加字段…" onclick="editOF()" /><br />
                    从 <input type="text" id="fromID" size="5" /> <input type="button" value="继承附加字段" onclick="fromOF()" /></td>
                <td><input type="button" value="&gt;" onclick="addField('lOF')" /></td></tr>
        </table>
        <input type="button" value="保存" onclick="save(false)" /> <input type="button" value="存为上级样式" onclick="save(true)" />
        <input type="button" value="删除样式" onclick="delDisp()" /> <input type="button" value="关闭" onclick="window.close()" />
    </form>
</body>
</html>
