<%@ Page Language="C#" AutoEventWireup="false" Inherits="Search_Mfind" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>高级检索</title>
    <script type="text/javascript">
        // The value box of the field chosen: the secret levels and retention periods from the server.
        function chField() {
            var f = document.getElementById("Select1").value, s = document.getElementById("Select2").value;
            var box = document.getElementById("ValueBox");
            if (f == "MjID") box.innerHTML = Search_Mfind.GetMj(s).value;
            else if (f == "BGQX") box.innerHTML = Search_Mfind.GetBGQX(s).value;
            else box.innerHTML = s == "间于" ? "<input size='8'>至<input size='8'>" : "<input size='18'>";
        }
        // Adds "field op 'value'" to the conditions, joined by Select3 (and/or).
        function addCond() {
            var f = document.getElementById("Select1").value, s = document.getElementById("Select2").value;
            var v = [], els = document.getElementById("ValueBox").childNodes;
            for (var i = 0; i < els.length; i++) if (els[i].value !== undefined) v.push(els[i].value.replace(/'/g, "''"));
            var ops = { "等于": "= '" + v[0] + "'", "包含": "like '%" + v[0] + "%'", "大于": "> '" + v[0] + "'", "小于": "< '" + v[0] + "'", "间于": "between '" + v[0] + "' and '" + v[1] + "'" };
            var t = document.getElementById("TEXTAREA1");
            t.value += (t.value == "" ? "" : " " + document.getElementById("Select3").value + " ") + f + " " + ops[s];
        }
        // Keeps the search in the session, then shows its results in the main frame's file list.
        function find() {
            var c = function (id) { return document.getElementById(id).checked; }, v = function (id) { return document.getElementById(id).value; };
            Search_Mfind.AJAXFind(v("TEXTAREA1"), v("searchKey"), c("AnxAtr"), c("fulltext"), c("onlyArchive"), c("onlyNOArchive"), c("category"), c("entry"), v("Text2"), v("Text3"));
            window.opener.top.right.location.href = "../Filelist/FileList.aspx?Type=Search&CID=0";
        }
    </script>
</head>
<body onload="chField()">
    <form id="form1" runat="server">
        <div>关键字：<input type="text" id="searchKey" runat="server" />
            <input type="checkbox" id="AnxAtr" runat="server" />附加属性
            <input type="checkbox" id="fulltext" runat="server" />全文</div>
        <div>从<input type="text" id="Text2" size="10" runat="server" />到<input type="text" id="Text3" size="10" runat="server" /></div>
        <div><input type="checkbox" id="category" checked runat="server" />分类
            <input type="checkbox" id="entry" checked runat="server" />条目
            <input type="checkbox" id="onlyArchive" runat="server" />只查已归档
            <input type="checkbox" id="onlyNOArchive" runat="server" />只查未归档</div>
        <div>
            <select id="Select1" runat="server" onchange="chField()">
                <option value="Subject">主题</option><option value="Author">责任者</option><option value="Tag">编号</option>
                <option value="FileDate">日期</option><option value="MjID">密级</option><option value="BGQX">保管期限</option>
                <option value="ZTC">主题词</option><option value="FLH">分类号</option><option value="Description">备注</option>
            </select>
            <select id="Select2" runat="server" onchange="chField()">
                <option>等于</option><option>包含</option><option>大于</option><option>小于</option><option>间于</option>
            </select>
            <span id="ValueBox"></span>
            <select id="Select3" runat="server"><option value="and">并且</option><option value="or">或者</option></select>
            <input type="button" value="添加条件" onclick="addCond()" />
        </div>
        <textarea id="TEXTAREA1" rows="4" cols="60" runat="server"></textarea>
        <div><input type="button" value="检索" onclick="find()" /></div>
        <asp:Label ID="Js" runat="server" />
    </form>
</body>
</html>
