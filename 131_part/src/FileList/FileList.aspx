<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_FileList_FileList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>文件列表</title>
</head>
<body onload="load()">
    <form id="AjaxFileList" runat="server">
        <asp:Label ID="Java" runat="server" />
        <input type="hidden" id="RecordCount" runat="server" />
        <input type="hidden" id="AddFlag" runat="server" />
        <table width="100%">
            <tr id="CategoryPicTR" runat="server"><td><span id="Cat_Name" runat="server"></span></td></tr>
            <tr><td><asp:Label ID="fileTitle" runat="server" /> <asp:Label ID="path" runat="server" /></td></tr>
            <tr><td><input type="button" value="返回" onclick="location.href = F.Goback(cid || 0, window.type).value" />
                <span id="MenuBar"></span> <asp:HyperLink ID="BatchUp" runat="server" NavigateUrl="javascript:void(0)">批量修改</asp:HyperLink></td></tr>
            <tr><td>检索: <a href="javascript:find('../File/Find/efind.aspx')">查找文件</a> <a href="javascript:find('../File/Find/mFind.aspx')">高级查找</a>
                <a href="javascript:void(showModalDialog('../File/Find/cFind.aspx?CID=' + cid, window))">按责任者查找</a> <a href="javascript:find('../Search/Mfind.aspx')">高级检索</a></td></tr>
        </table>
        <table id="List" width="100%" border="1" cellspacing="0"></table>
        <div id="Pager"></div>
        <div id="Meg"></div>
        <iframe id="FindiFrame" runat="server" style="display:none"></iframe>
    </form>
    <script type="text/javascript">
        var F = File_FileList_FileList, Q = {}, ids = [], cols, size, order = "";
        location.search.substring(1).replace(/([^&=]+)=([^&]*)/g, function (a, k, v) { Q[k.toUpperCase()] = decodeURIComponent(v.replace(/\+/g, " ")); });
        var cid = Q.CID || "", type = Q.TYPE || "", kind = Q.KIND || 0;
        function text(v) { return v == null ? "" : String(v).replace(/&/g, "&amp;").replace(/</g, "&lt;"); }
        function load() {
            var name = F.GetCatName(type, cid).value;
            document.getElementById("Cat_Name").innerHTML = text(name);
            document.getElementById("fileTitle").innerHTML = text(name);
            document.getElementById("path").innerHTML = text(F.GetPath(type, cid).value);
            size = F.GetPageSize(document.body.clientHeight).value;
            cols = F.GetXml(cid || 0, kind).value.Rows;
            var bar = F.MenuBar(cid || 0, "DB,1").value.Rows, h = "";
            for (var i = 0; i < bar.length; i++)
                if (bar[i].mVisible == "1") h += "<input type='button' value='" + text(bar[i].mText) + "'" + (bar[i].mEnable == "1" ? "" : " disabled") + " onclick='menu(" + bar[i].id + ")' /> ";
            document.getElementById("MenuBar").innerHTML = h;
            list();
        }
        // The entries' IDs (a folder's, or the search results the session holds), then a page of them.
        function list() {
            var r = type == "Search" ? F.Search(order) : type == "SearchSP" ? F.SearchSP() : F.openCatlog(cid || 0, order);
            ids = r.value ? r.value.Rows : [];
            document.getElementById("RecordCount").value = ids.length;
            show(0);
        }
        // The menu bar's items, as the tree's menu has them on this folder: 1 刷新; 45 新建目录, 208's dialog; 46 新建文件,
        // 332's, whose answer opens the new entry's card (086); each then lists again. 102 上传文件: 325's dialog, which
        // sets AddFlag and submits this form.
        function menu(no) {
            var id = cid || 0;
            if (no == 45) showModalDialog("../File/mireMexAddCategory.aspx?PID=" + id + "&suf=" + (id > 0 ? "Category" : "OrgCategory"), window, "dialogWidth:560px;dialogHeight:420px");
            if (no == 46) { var r = showModalDialog("../File/mireMexAddFile.aspx?CID=" + id, window, "dialogWidth:420px;dialogHeight:260px"); if (r) window.open("../Property/mireMexCards.aspx?ItemID=" + r + "&ISTV=false"); }
            if (no == 102) showModalDialog("../File/updatafile.aspx?CID=" + id, window, "dialogWidth:460px;dialogHeight:360px");
            else list();
        }
        function sort(field) { order = order == field + " asc" ? field + " desc" : field + " asc"; list(); }
        function show(page) {
            var names = [], part = [], h = "<tr><th></th>";
            for (var i = 0; i < cols.length; i++) {
                names.push(cols[i].SortExpression);
                h += "<th><a href='javascript:sort(\"" + cols[i].SortExpression + "\")'>" + text(cols[i].HeaderText) + "</a></th>";
            }
            for (var i = page * size; i < ids.length && i < (page + 1) * size; i++) part.push(ids[i].ID);
            var rows = part.length ? F.GetCatlog(part.join(","), names).value.Rows : [];
            for (var i = 0; i < rows.length; i++) {
                var r = rows[i], folder = r.Suffix.charAt(0) == "#";
                h += "<tr style='" + r.Style + "' onclick='meg(" + r.ID + "," + r.Kind + ")'><td><img src='" + r.SuffImg + "' /></td>";
                for (var j = 0; j < names.length; j++) {
                    var v = names[j] == "FileDate" ? text(r.HtmlDate) : text(r[names[j]]);
                    if (j == 0 && folder) v = "<a href='FileList.aspx?SV=" + encodeURIComponent(r.SV) + "&DB=" + encodeURIComponent(r.DB) + "&CID=" + r.ID + "&Kind=" + r.Kind + "'>" + v + "</a>";
                    h += "<td>" + v + (j == 0 ? (r.HtmlSubject || "") : "") + "</td>";
                }
                h += "</tr>";
            }
            document.getElementById("List").innerHTML = h;
            var pages = Math.max(1, Math.ceil(ids.length / size)), p = "共" + ids.length + "条 " + (page + 1) + "/" + pages;
            if (page > 0) p += " <a href='javascript:show(" + (page - 1) + ")'>上一页</a>";
            if (page + 1 < pages) p += " <a href='javascript:show(" + (page + 1) + ")'>下一页</a>";
            document.getElementById("Pager").innerHTML = p;
        }
        // An entry's details, its properties in the cards window (mireMexCards, as 120's 属性 opens them; its card is a tab there);
        // its sequence number (165, which then submits this list's form with AddFlag) and the display style of its cards (089).
        function meg(id, kind) {
            document.getElementById("Meg").innerHTML = F.GetMeg(id).value +
                "<a href='javascript:callDialog1(\"../Property/mireMexCards.aspx?ItemID=" + id + "\",650,520)'>属性</a> " +
                "<a href='javascript:void(showModalDialog(\"../File/InputTier_Sequence.aspx?CID=" + id + "\", window))'>顺序</a> " +
                "<a href='javascript:void(showModalDialog(\"../Property/Card_MuSie.aspx?CID=" + id + "&Kind=" + kind + "\", window))'>显示样式</a> " +
                "<a href='javascript:arcDialog(\"../File/ToArcBox.aspx?CIDs=" + id + "\")'>移入预归档</a> <a href='javascript:arcDialog(\"../Archive/cancel.aspx?CID=" + id + "\")'>注销</a>";
        }
        // 071 ToArcBox (the entry into the pre-archive box, then GetRightWindow's list again), 116 cancel (its archive
        // number cancelled, then the tree's subHide and the list again): modal dialogs with this window as argument.
        function arcDialog(url) {
            showModalDialog(url + "&SV=" + encodeURIComponent(Q.SV || "") + "&DB=" + encodeURIComponent(Q.DB || ""), window, "dialogWidth:360px;dialogHeight:160px");
        }
        // The search dialogs (340, 360, 043) answer into their opener's right frame; 360 and 071 ask it by GetRightWindow.
        function find(url) { window.open(url + "?CID=" + cid, "_blank", "width=640,height=480,resizable=yes"); }
        function GetRightWindow() { return window; }
        function callDialog1(url, width, height) { window.open(url, "_blank", "width=" + width + ",height=" + height); }
        // A file of an entry ("id|sequence"): 257's window, which shows it (229's ReadFile.aspx) under the entry's subject.
        function openfile(sv, db, id, suffix, win) {
            // 350 xmlhttp2.aspx: the user's right on it, 0 no reading.
            var x = new XMLHttpRequest();
            x.open("GET", "../File/xmlhttp2.aspx?sType=ReadFile&cid=" + encodeURIComponent(id), false);
            x.send();
            if (x.responseText == "0") return alert("没有阅读权限");
            window.open("../File/openFile.aspx?sv=" + encodeURIComponent(sv) + "&db=" + encodeURIComponent(db) + "&cid=" + encodeURIComponent(id));
        }
    </script>
</body>
</html>
