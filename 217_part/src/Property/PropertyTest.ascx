<%@ Control Language="C#" AutoEventWireup="false" Inherits="Property_PropertyTest" %>
<style type="text/css">
    .setSx, .set { font-weight: bold; border: 1px solid #888; border-bottom: none; cursor: pointer; }
    .unsetSx, .unset { border-bottom: 1px solid #888; cursor: pointer; }
    .undisSx, .undis { display: none; }
    .frameMB, .frameMC { width: 100%; height: 385px; }
</style>
<script type="text/javascript">
    // A tab: its cell shows set, the pane of the same place in the tab box shows, and a frame there
    // that keeps its address in lang loads it now.
    function showTab(td, box, on, off, dis, undis) {
        var tds = td.parentNode.cells, n = 0, panes = [], k = document.getElementById(box).childNodes;
        for (var i = 0; i < k.length; i++) if (k[i].tagName == "DIV") panes.push(k[i]);
        for (var i = 0, j = 0; i < tds.length; i++) {
            if (tds[i].getAttribute("name") != td.getAttribute("name")) continue;
            if (tds[i] == td) n = j;
            tds[i].className = tds[i] == td ? on : off; j++;
        }
        for (var i = 0; i < panes.length; i++) panes[i].className = i == n ? dis : undis;
        var f = panes[n] ? panes[n].getElementsByTagName("IFRAME") : [];
        for (var i = 0; i < f.length; i++) if (!f[i].getAttribute("src") && f[i].lang) f[i].src = f[i].lang;
    }
    function setNavSx(td, box) { showTab(td, box, "setSx", "unsetSx", "disSx", "undisSx"); }
    function setNavOt(td, box) { showTab(td, box, "set", "unset", "dis", "undis"); }
    // The edit mode: the body tab and the extra-field template link show while it is on.
    function CheckSet(cb) {
        var w = document.getElementById("navWBXG"), t = document.querySelector("[id$=TDoftao]");
        if (w) w.style.display = cb.checked ? "" : "none";
        if (t) t.style.display = cb.checked ? "" : "none";
    }
    // The web-page body: changed or removed in its editor.
    function fGkzw() { var f = document.getElementById("IFRAME_9"); if (f) window.open(f.lang); }
    function fDelFile() { fGkzw(); }
    // A body-text template applied to the file (070's dialog), then the card read again.
    function fTymb() {
        var r = window.showModalDialog("TaoYongZW.aspx?CID=" + document.getElementById("PutCID").value, window, "dialogWidth:600px;dialogHeight:420px");
        if (r != null) location.reload();
    }
    // 附加属性套用: the fields of the template picked in 214's dialog are copied into the 附加属性 frame's entry.
    function CopyOf() {
        var r = showModalDialog("CopyOtherFieldTpls.aspx", window, "dialogWidth:600px;dialogHeight:400px");
        var f = document.getElementById("IFRAME_8");
        if (r && f) f.contentWindow.CopyOf(r);
    }
</script>
<table width="740" cellpadding="0" cellspacing="0">
    <tr>
        <td><asp:Label ID="LabName" runat="server" />
            <asp:Button ID="Button3" runat="server" Text="新建" />
            <asp:Button ID="Button1" runat="server" Text="上一条" CssClass="LastRecord" />
            <asp:Button ID="Button2" runat="server" Text="下一条" CssClass="NextRecord" /></td>
        <td rowspan="2"><iframe id="IFRAME_Img" runat="server" frameborder="0" scrolling="no" style="width:120px;height:100px"></iframe></td>
    </tr>
    <tr>
        <td>
            <asp:Label ID="LabPath1" runat="server" /><asp:Label ID="LabPath" runat="server" />
            <asp:Label ID="LabFileNO1" runat="server" /><asp:Label ID="LabFileNO" runat="server" />
            <asp:Label ID="LabBiaoSi1" runat="server" /><asp:Label ID="LabBiaoSi" runat="server" />
            <asp:Label ID="LabMj1" runat="server" /><asp:Label ID="LabMj" runat="server" />
            <asp:Label ID="LabEmergency1" runat="server" /><asp:Label ID="LabEmergency" runat="server" />
            <asp:Label ID="LabSubject1" runat="server" /><asp:Label ID="LabSubject" runat="server" />
            <asp:Label ID="LabAuthor1" runat="server" /><asp:Label ID="LabAuthor" runat="server" />
            <asp:Label ID="LabTag1" runat="server" /><asp:Label ID="LabTag" runat="server" />
            <asp:Label ID="LabFileDate1" runat="server" /><asp:Label ID="LabFileDate" runat="server" />
        </td>
    </tr>
</table>
<table width="740" cellpadding="0" cellspacing="0">
    <tr><td id="TDGDBH" runat="server"><asp:Label ID="LabGDBH" runat="server" /></td></tr>
    <tr id="TRAB" runat="server">
        <td><asp:Label ID="LabBGQX1" runat="server" /><asp:Label ID="LabBGQX" runat="server" />
            <asp:Label ID="LabArchiveNO1" runat="server" /><asp:Label ID="LabArchiveNO" runat="server" /></td>
    </tr>
    <tr>
        <td id="TDzy" runat="server">
            <table><tr>
                <td id="TDGhzw" runat="server"><a id="AGhzw" runat="server"></a></td>
                <td id="TDTymb" runat="server"><a id="ATymb" runat="server" href="#" onclick="fTymb()">套用模板</a></td>
                <td id="TDWbxg" runat="server"><a id="AWbxg" runat="server"></a></td>
            </tr></table>
        </td>
    </tr>
</table>
<table id="TabSx" runat="server" width="740" cellpadding="0" cellspacing="0">
    <tr id="TRtitleSx" runat="server"><td id="TDnavSx" runat="server"></td></tr>
    <tr><td id="TDtitleSx" runat="server"></td></tr>
    <tr><td id="TDsxmain" runat="server"></td></tr>
    <tr><td id="TDmain" runat="server"><table><tr><td id="TDdv" runat="server"></td></tr></table></td></tr>
</table>
<table id="TabOt" runat="server" width="740" cellpadding="0" cellspacing="0">
    <tr id="TRtitleOt" runat="server"></tr>
    <tr><td id="TDtitleOt" runat="server"></td></tr>
    <tr><td id="TDotmain" runat="server"></td></tr>
</table>
<table id="TableBZ" runat="server" width="720"><tr><td></td></tr></table>
<table id="TableOF" runat="server" width="720">
    <tr><td id="TDoftao" runat="server"><a id="Aotch" runat="server" href="javascript:CopyOf()">附加属性套用</a></td></tr>
    <tr><td id="TDOf" runat="server"></td></tr>
</table>
<script type="text/javascript">
    // A tab's card, once saved (its answer counts the window's isClose up), is read again from its address, so that it
    // shows what was stored and a next 保存 posts its fields again.
    var isClose = 0, isCloseSeen = 0;
    (function () {
        var f = document.getElementsByTagName("IFRAME");
        for (var i = 0; i < f.length; i++) f[i].addEventListener("load", function () {
            if (isClose == isCloseSeen) return;
            isCloseSeen = isClose;
            this.contentWindow.location.replace(this.contentWindow.location.href);
        });
    })();
</script>
