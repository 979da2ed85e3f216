<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_MuFr" %>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自定义显示字段</title>
    <style type="text/css">
        .sfblue { color: blue; } .sfOlive { color: olive; } .sfgreen { color: green; }
        select { width: 150px; height: 220px; }
    </style>
    <script type="text/javascript">
        function el(id) { return document.getElementById(id); }
        var last = null;
        // A field picked in one list; the chosen fields (ListZH) and their names (ListNA) go together.
        function listclick(list) { last = list; zhchange(list); }
        function zhchange(list) {
            list = list && list.id ? list : (window.event ? window.event.srcElement : last);
            if (list.id == "ListZH") el("ListNA").selectedIndex = list.selectedIndex;
            if (list.id == "ListNA") el("ListZH").selectedIndex = list.selectedIndex;
        }
        // A standard or extra field into the chosen ones, under its name (lang).
        function zhadd() {
            var from = last && (last.id == "ListBZ" || last.id == "ListOF") ? last : el("ListBZ");
            var o = from.options[from.selectedIndex];
            if (!o) return;
            var z = new Option(o.text, o.value), n = new Option(o.getAttribute("lang") || o.text, o.value);
            z.className = n.className = o.className;
            el("ListZH").options.add(z); el("ListNA").options.add(n);
            from.remove(from.selectedIndex);
        }
        // The chosen field out again.
        function zhdel() {
            var i = el("ListZH").selectedIndex;
            if (i < 0) i = el("ListNA").selectedIndex;
            if (i < 0) return;
            el("ListZH").remove(i); el("ListNA").remove(i);
        }
        function Snod() { }
        // The lists post nothing of their own: their options are the page's, made again on each answer.
        function post(item) {
            var s = document.getElementsByTagName("select");
            for (var i = 0; i < s.length; i++) if (s[i].id != "dDownL") s[i].selectedIndex = -1;
            el("sItem").value = item;
            document.forms[0].submit();
        }
        function save() {
            var z = el("ListZH").options, n = el("ListNA").options, f = [], d = [];
            if (z.length == 0) { alert("请选择显示的字段！"); return; }
            for (var i = 0; i < z.length; i++) { f.push(z[i].value); d.push(n[i].text); }
            post(f.join(",") + "$" + d.join(","));
        }
        function del() { if (confirm("删除这个显示方式？")) post(""); }
    </script>
</head>
<body>
    <form id="frmMuSie" runat="server">
        <input type="hidden" id="sItem" name="sItem" />
        <input type="hidden" id="sID" runat="server" />
        <input type="hidden" id="sCID" runat="server" />
        <table>
            <tr><td colspan="4">所在分类：</td></tr>
            <tr><td colspan="4" id="tdp2" runat="server"></td></tr>
            <tr><td colspan="4">样式：<asp:DropDownList ID="dDownL" runat="server">
                    <asp:ListItem Value="0">默认</asp:ListItem>
                    <asp:ListItem Value="20">样式一</asp:ListItem>
                    <asp:ListItem Value="21">样式二</asp:ListItem>
                    <asp:ListItem Value="22">样式三</asp:ListItem>
                    <asp:ListItem Value="23">样式四</asp:ListItem>
                    <asp:ListItem Value="24">样式五</asp:ListItem>
                    <asp:ListItem Value="31">样式六</asp:ListItem>
                    <asp:ListItem Value="32">样式七</asp:ListItem>
                </asp:DropDownList>
                <asp:CheckBox ID="CheckBox1" runat="server" Text="附加属性另成一页" /></td></tr>
            <tr><td>标准字段</td><td>附加字段</td><td>显示字段</td><td>显示名称</td></tr>
            <tr><td><asp:ListBox ID="ListBZ" runat="server" /></td>
                <td><asp:ListBox ID="ListOF" runat="server" /></td>
                <td><asp:ListBox ID="ListZH" runat="server" /></td>
                <td><asp:ListBox ID="ListNA" runat="server" /></td></tr>
            <tr><td colspan="4">
                <asp:RadioButton ID="RbSv1" runat="server" GroupName="RbS" Text="修改" />
                <asp:RadioButton ID="RbSv2" runat="server" GroupName="RbS" Text="另存" />
                <asp:RadioButton ID="RbSv3" runat="server" GroupName="RbS" Text="新建" />
                <input type="button" value="保存" onclick="save()" />
                <input type="button" id="butSubDel" runat="server" value="删除" disabled="disabled" onclick="del()" /></td></tr>
        </table>
    </form>
</body>
</html>
