<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Of_zymb" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>附加字段</title>
    <base target="_self" />
    <script type="text/javascript">
        // The list's options: text the name, value the default value ("#null": no type), oftype (the
        // code's "label") the type, title the choices, oldseq the field's number when the page was read.
        function list() { return document.getElementById("Mul_SelSrc"); }
        function init() {
            var o = list().options;
            for (var i = 0; i < o.length; i++) {
                o[i].setAttribute("oftype", o[i].getAttribute("label") || ""); o[i].removeAttribute("label");
                if (o[i].value == "#null") o[i].value = "";
            }
            show();
        }
        function show() {
            var o = list().options[list().selectedIndex];
            document.getElementById("fName").value = o ? o.text : "";
            document.getElementById("fType").value = o ? o.getAttribute("oftype") : "1";
            document.getElementById("fSub").value = o ? o.title : "";
            document.getElementById("fValue").value = o ? o.value : "";
        }
        function put(o) {
            var n = document.getElementById("fName").value;
            if (n == "") { alert("名称不能为空"); return false; }
            o.text = n; o.value = document.getElementById("fValue").value;
            o.setAttribute("oftype", document.getElementById("fType").value);
            o.title = document.getElementById("fSub").value;
            return true;
        }
        function add() {
            var o = document.createElement("option");
            o.setAttribute("oldseq", "*");
            if (put(o)) { list().appendChild(o); o.selected = true; }
        }
        function edit() { var o = list().options[list().selectedIndex]; if (o) put(o); }
        function del() { var o = list().options[list().selectedIndex]; if (o) { list().removeChild(o); show(); } }
        function move(d) {
            var s = list(), i = s.selectedIndex, j = i + d;
            if (i < 0 || j < 0 || j >= s.options.length) return;
            s.insertBefore(s.options[d < 0 ? i : j], s.options[d < 0 ? j : i]);
        }
        // sItem: the fields in order, "$|," between them, each "name|$,type|$,choices|$,value|$,oldseq".
        function save() {
            var o = list().options, a = [];
            for (var i = 0; i < o.length; i++)
                a.push([o[i].text, o[i].getAttribute("oftype"), o[i].title, o[i].value, o[i].getAttribute("oldseq")].join("|$,"));
            document.getElementById("sItem").value = a.join("$|,");
            list().disabled = true;
            return true;
        }
    </script>
</head>
<body style="font-size: 12px" onload="init()">
    <form id="Zymb_OF" runat="server" onsubmit="return save()">
        <input type="hidden" id="OldSeqs" runat="server" />
        <input type="hidden" id="sItem" name="sItem" />
        <table>
            <tr><td rowspan="5"><select id="Mul_SelSrc" runat="server" size="12" style="width: 160px" onchange="show()"></select></td>
                <td>名称</td><td><input type="text" id="fName" maxlength="50" /></td></tr>
            <tr><td>类型</td><td><select id="fType">
                <option value="0">金额</option><option value="1">文本</option><option value="2">数字</option>
                <option value="3">日期</option><option value="4">时间</option><option value="5">多行文本</option>
                <option value="6">下拉选择</option><option value="7">是否</option><option value="8">多选</option></select></td></tr>
            <tr><td>选项</td><td><input type="text" id="fSub" title="下拉、多选的选项，用逗号分开" /></td></tr>
            <tr><td>默认值</td><td><input type="text" id="fValue" /></td></tr>
            <tr><td colspan="2">
                <input type="button" value="添加" onclick="add()" /> <input type="button" value="修改" onclick="edit()" />
                <input type="button" value="删除" onclick="del()" /> <input type="button" value="上移" onclick="move(-1)" />
                <input type="button" value="下移" onclick="move(1)" /></td></tr>
        </table>
        <input type="submit" value="保存" /> <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
