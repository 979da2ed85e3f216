<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_TZH" %>
<script runat="server">
    // Written without indents: Mono writes a multi-line box's text after a line break and the indent of its place
    // in the table, which the browser keeps in the text and posts back (two tabs more on every save).
    protected override HtmlTextWriter CreateHtmlTextWriter(System.IO.TextWriter tw) { return new HtmlTextWriter(tw, ""); }
</script>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>属性</title>
    <script type="text/javascript">
        var cid = (/[?&]ItemID=(\d+)/i.exec(location.search) || [0, 0])[1];
        function field(name) { return document.getElementById("txt" + name); }
        // The script the code registers for a date box ($(...).datepicker()): jQuery UI is not in the
        // site, so the box takes a typed date.
        function $(a) { if (typeof a == "function") return a(); return { datepicker: function () { } }; }
        function onAuthorNo() {
            var r = window.showModalDialog("AuthorList.aspx?CID=" + cid, window, "dialogWidth:300px;dialogHeight:150px;status:no");
            if (r != null) field("Author").value = r;
        }
        // The number box (Tag): a document number of the file date's year from the numbering dialog (168).
        function onFileAutoNo() {
            var d = field("FileDate"), y = (d && /^\d{4}/.exec(d.value) || [new Date().getFullYear()])[0];
            var r = window.showModalDialog("fileautono.aspx?YearX=" + y, window, "dialogWidth:420px;dialogHeight:260px;status:no");
            if (r != null) field("Tag").value = r;
        }
        function GetZtc() { var v = Property_Card_TZH.Gztc(field("Subject").value).value; if (v) field("ZTC").value = v; }
        function GetFlh() { var v = Property_Card_TZH.Gflh(field("Subject").value).value; if (v) field("FLH").value = v; }
        function ShowWbxz(box, items) { var v = prompt(items, box.value); if (v != null) box.value = v; }
        function TestIsDate2(box) {
            if (box.value != "" && isNaN(Date.parse(box.value.replace(/-/g, "/")))) { alert("日期格式不对"); box.value = ""; }
        }
        function setIframeHeight() {
            var f = document.getElementById("Iframe").value && parent.document.getElementById(document.getElementById("Iframe").value);
            if (f) f.style.height = document.body.scrollHeight + "px";
        }
    </script>
</head>
<body onload="setIframeHeight()">
    <form id="FormBZ" runat="server">
        <input type="hidden" id="FirstName" runat="server" />
        <input type="hidden" id="Path" runat="server" />
        <input type="hidden" id="Iframe" runat="server" />
        <asp:Table ID="Table1" runat="server" Width="100%" />
        <input type="submit" value="保存" />
    </form>
</body>
</html>
