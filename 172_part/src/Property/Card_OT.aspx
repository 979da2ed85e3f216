<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_OT" %>
<%@ Register Src="~/PropertyTest/PagesControl.ascx" TagPrefix="uc" TagName="PagesControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>清单</title>
    <style type="text/css">.btn { cursor: pointer; margin-right: 6px; }</style>
    <script type="text/javascript">
        function reload() { document.forms[0].submit(); }
        function seq(v) { document.getElementById("PSeq").value = v; reload(); }
        // A dialog of the list (an attachment, a note, a copy's state ...), then the list is read again;
        // Addpa: the number of copies to add.
        function fGhzw(url, w, h) {
            if (url == "Addpa") { document.getElementById("DIVinput").style.display = ""; return; }
            if (window.showModalDialog) { window.showModalDialog(url, window, "dialogWidth:" + w + "px;dialogHeight:" + h + "px;status:no"); reload(); return; }
            // Without modal dialogs (Chromium): a window of its own, its opener this list, read again once it closes.
            var d = window.open(url, "", "width=" + w + ",height=" + h), t = setInterval(function () { if (d.closed) { clearInterval(t); reload(); } }, 500);
        }
        function addPaper() {
            var n = document.getElementById("txtNum").value;
            if (!/^\d+$/.test(n) || n == 0) { alert("请输入份数"); return false; }
            document.getElementById("PSeq").value = "Add&" + n;
            return true;
        }
        // Delete an attachment (its sequence) or an old version (its ID); Ret&id: a borrowed copy returned.
        function fOtdo(v, s, who) {
            if (String(v).indexOf("Ret&") == 0) { if (confirm(who + " 归还第" + s + "份？")) seq(v); }
            else if (confirm("确定删除？")) seq(v);
        }
        // The body templates (zwmb): into a folder; apply a template to the opener's body.
        function fNtdo(v) { seq(v); }
        function fMtdo(id) { window.returnValue = id; try { parent.fMtdo(id); } catch (e) { } }
        // A file of the entry ("id|sequence"): 257's window shows it.
        function openfile(sv, db, id, suffix, win) {
            window.open("../File/openFile.aspx?sv=" + encodeURIComponent(sv) + "&db=" + encodeURIComponent(db) + "&cid=" + encodeURIComponent(id));
        }
    </script>
</head>
<body style="margin: 0">
    <form id="Form1" runat="server">
        <input type="hidden" id="PSeq" runat="server" />
        <table width="100%">
            <tr><td id="TDPress" runat="server"></td></tr>
            <tr><td><div id="DIVinput" runat="server" style="display:none">份数 <input type="text" id="txtNum" size="4" />
                <asp:ImageButton ID="ImageButton1" runat="server" AlternateText="确定" OnClientClick="return addPaper()" /></div></td></tr>
            <tr><td><asp:DataGrid ID="DGrid" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" EnableViewState="false" Width="100%">
                <PagerStyle Visible="false" /></asp:DataGrid></td></tr>
            <tr><td><uc:PagesControl ID="PagesControl" runat="server" /></td></tr>
        </table>
    </form>
</body>
</html>
