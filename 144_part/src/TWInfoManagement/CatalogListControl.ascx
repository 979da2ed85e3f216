<%@ Control Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_CatalogListControl" %>
<%@ Register TagPrefix="uc1" TagName="MisTreeView" Src="~/Control/MisTree/MisTreeView.ascx" %>
<script type="text/javascript">
    // The list of the query's Type (DW, RY, TS, RP) under catalog cid, one page of it: GetPageHTML
    // gives the breadcrumb and the list with its page bar.
    var CatalogList = { type1: "Catalog", type2: "<%= HttpUtility.JavaScriptStringEncode(Request.QueryString["Type"]) %>", cid: 0, size: 10 };
    function DataBind(type1, cid, index) {
        var r = TWInfoManagement_CatalogListControl.GetPageHTML(type1, CatalogList.type2, cid, CatalogList.size, index).value;
        CatalogList.type1 = type1;
        CatalogList.cid = cid;
        document.getElementById("CatalogPath").innerHTML = r[0];
        document.getElementById("CatalogPage").innerHTML = r[1];
    }
    function closeTreeView() { document.getElementById("CatalogTree").style.display = "none"; }
    // The page bar's links: a page, the parent catalog, the page count (asks for a page to go to).
    function mouseclick(el) { DataBind(CatalogList.type1, CatalogList.cid, parseInt(el.innerHTML, 10) - 1); }
    function mouseover(el) { el.style.textDecoration = "underline"; }
    function mouseout(el) { el.style.textDecoration = "none"; }
    function UpPageto(pid) { DataBind("Catalog", pid, 0); }
    function dblclick(el, index, count) {
        var n = prompt("1 - " + count, index + 1);
        if (n) DataBind(CatalogList.type1, CatalogList.cid, parseInt(n, 10) - 1);
    }
</script>
<div id="CatalogTree"><uc1:MisTreeView ID="MisTreeView1" runat="server" /></div>
<div id="CatalogPath"></div>
<div id="CatalogPage"></div>
<script type="text/javascript">DataBind("Catalog", 0, 0);</script>
