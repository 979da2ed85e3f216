<%@ Page Language="C#" AutoEventWireup="false" Inherits="FileBox_Filelist" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <script type="text/javascript">
        // The list of the entries under the node CurId (0: the database's top), or of a search below it.
        var CurId = 0, ListType = "", PageMode = "<%= Request.QueryString["PageMode"] == "File" ? "File" : "" %>";
        var NotShowLi = "<%= HttpUtility.JavaScriptStringEncode(FileList_NotShowLi) %>";
        function getElById(id) { return document.getElementById(id); }
        function AllLoad_1(id) {
            CurId = id;
            ListType = "";
            getElById("CatalogName").innerText = id == 0 ? FileBox_Filelist.GetDbDes().value : FileBox_Filelist.getPath(id).value;
            Show(FileBox_Filelist.openCatlog(id, "", NotShowLi).value);
        }
        function Show(list) {
            var html = "";
            for (var i = 0; i < list.Rows.length; i++) {
                var r = list.Rows[i], folder = String(r.Suffix).charAt(0) == "#";
                html += "<tr><td><input type='checkbox' name='Cid' value='" + r.ID + "'></td><td><a href='" +
                    (folder ? "#' onclick='AllLoad_1(" + r.ID + ");return false;'" : "../File/readfile.aspx?CID=" + r.ID + "' target='_blank'") +
                    ">" + Html(r.Subject) + "</a></td><td>" + Html(folder ? "" : r.Suffix) + "</td><td>" + (r.HtmlDate || (r.FileDate ? r.FileDate.toLocaleDateString() : "")) +
                    "</td><td>" + (folder ? "" : "<a href='Download.aspx?CID=" + r.ID + "&Sequence=0&Login=" + LoginStr() + "'>下载</a>") + "</td></tr>";
            }
            getElById("List").innerHTML = "<table>" + html + "</table>";
            getElById("CatalogMber").innerText = list.Rows.length;
        }
        // 253 Download.aspx logs in from Login (GetLoginStr), as a download tool that has no session does.
        function LoginStr() { return window.Login || (window.Login = FileBox_Filelist.GetLoginStr().value); }
        function Html(s) { var d = document.createElement("div"); d.innerText = s == null ? "" : s; return d.innerHTML; }
        function Checked() {
            var ids = [], boxes = document.getElementsByName("Cid");
            for (var i = 0; i < boxes.length; i++) if (boxes[i].checked) ids.push(Number(boxes[i].value));
            return ids;
        }
        function GoUp() {
            var id = Number(FileBox_Filelist.Goback(CurId, ListType).value);
            if (id == -1) alert("已是最上层"); else AllLoad_1(id);
        }
        // CatFind gives the IDs found; GetCatlog their rows.
        function Find() {
            var found = FileBox_Filelist.CatFind(CurId, getElById("FindStr").value, "", PageMode).value.Rows, ids = [];
            for (var i = 0; i < found.length; i++) ids.push(found[i].ID);
            Show(ids.length ? FileBox_Filelist.GetCatlog(ids.join(","), ["Subject"]).value : { Rows: [] });
            ListType = "Search";
        }
        function Del() { FileBox_Filelist.DelFile(Checked()); AllLoad_1(CurId); }
    </script>
</head>
<body style="font-size: 12px" onload="AllLoad_1(0)">
    <form id="AjaxFileList" runat="server">
        <input type="button" value="目录" onclick="var t = getElById('TreeView'); t.style.display = t.style.display == 'none' ? '' : 'none';" />
        <input type="button" value="上一级" onclick="GoUp()" />
        <input type="text" id="FindStr" /><input type="button" value="搜索" onclick="Find()" />
        <input type="button" value="删除" onclick="Del()" />
        <div id="TreeView" style="display: none"><uc:MisTreeView ID="MisTreeView1" runat="server" /></div>
        <div><asp:Label ID="CatalogName" runat="server" /> (<asp:Label ID="CatalogMber" runat="server" />)</div>
        <div id="List"></div>
    </form>
</body>
</html>
