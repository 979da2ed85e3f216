<%@ Page Language="C#" AutoEventWireup="false" Inherits="PublicFile_Default" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc1" TagName="MisTreeView" %>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <script type="text/javascript">
        function getElById(id) { return document.getElementById(id); }
        // The rows of an Ajax answer's table; its error shown.
        function Rows(r) {
            if (r.error) { alert(r.error.Message); return []; }
            return r.value ? r.value.Rows : [];
        }
        // The category shown (0: none), whose 返回上级 (Goback) goes to its parent's list, or to the database (MisDataBase) from none.
        var cid = 0;
        // A click on a category of the tree: its name, path and entries.
        function AllLoad_1(id) {
            cid = id;
            getElById("path").innerHTML = PublicFile_Default.GetCatName("", String(id)).value + " " + PublicFile_Default.GetPath("", String(id)).value;
            ShowList(Rows(PublicFile_Default.openCatlog(id, "")));
        }
        function Find() {
            getElById("path").innerHTML = PublicFile_Default.GetCatName("Search", "").value;
            ShowList(Rows(PublicFile_Default.SheachWd(0, encodeURIComponent(getElById("KeyWord").value))));
        }
        // The list of the entries given (rows with their ID), in the columns of GetXml.
        function ShowList(ids) {
            var cids = [], cols = Rows(PublicFile_Default.GetXml(0, 0)), names = [], html = "<table>";
            for (var i = 0; i < ids.length; i++) cids.push(ids[i].ID);
            for (var i = 0; i < cols.length; i++) names.push(cols[i].DataField);
            var rows = cids.length ? Rows(PublicFile_Default.GetCatlog(cids.join(","), names)) : [];
            for (var i = 0; i < rows.length; i++) {
                var r = rows[i];
                html += "<tr><td><img src='" + r.SuffImg + "' /></td><td><a href='javascript:ShowMeg(" + r.ID + ")' style='" + r.Style + "'>"
                    + r.Subject + "</a>" + (r.HtmlSubject || "") + (r.Des || "") + "</td>";
                for (var j = 0; j < names.length; j++) html += "<td>" + (r[names[j]] || "") + "</td>";
                html += "<td>" + (r.HtmlDate || "") + "</td></tr>";
            }
            getElById("RecordCount").value = rows.length;
            getElById("List").innerHTML = html + "</table>";
        }
        function ShowMeg(id) { getElById("Meg").innerHTML = PublicFile_Default.GetMeg(id).value; }
        // A file of the entry's details ("id|sequence"): 257's window, which shows it (229's ReadFile.aspx) under the entry's subject.
        function openfile(sv, db, id, suffix, win) {
            window.open("../File/openFile.aspx?sv=" + encodeURIComponent(sv) + "&db=" + encodeURIComponent(db) + "&cid=" + encodeURIComponent(id));
        }
        // The login (036, ../UsbKey/PassWLogin.aspx) in a dialog frame: after it, it reloads this page and calls closeWin.
        function LoginPage() {
            getElById("LoginFrame").src = "../UsbKey/PassWLogin.aspx";
            getElById("LoginDiv").style.display = "";
        }
        function closeWin() { getElById("LoginDiv").style.display = "none"; }
        window.onload = function () { ShowList(Rows(PublicFile_Default.GetCatalogList(0, 10))); };
    </script>
</head>
<body>
    <form id="AjaxFileList" runat="server">
        <div id="TitleDiv" runat="server"><asp:Label ID="LoginMeg" runat="server" /></div>
        <input id="KeyWord" type="text" runat="server" /><input type="button" value="搜索" onclick="Find()" />
        <input type="button" value="分类" onclick="getElById('TreeView').style.display = ''" />
        <input type="button" value="返回上级" onclick="location.href = PublicFile_Default.Goback(cid, '').value" />
        <div id="TreeView" style="display:none"><uc1:MisTreeView ID="MisTreeView1" runat="server" /></div>
        <asp:Label ID="path" runat="server" />
        <div id="List"></div>
        <div id="Meg"></div>
        <div id="LoginDiv" style="display:none"><iframe id="LoginFrame" width="400" height="240"></iframe></div>
        <input id="RecordCount" type="hidden" runat="server" />
        <input id="AddFlag" type="hidden" runat="server" />
        <asp:Label ID="js" runat="server" />
    </form>
</body>
</html>
