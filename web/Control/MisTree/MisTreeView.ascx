<%@ Control Language="C#" AutoEventWireup="false" Inherits="Control_MisTree_MisTreeView" %>
<style type="text/css">
    .MisTree ul { list-style: none; margin: 0; padding-left: 14px; }
    .MisTree a { color: #000; text-decoration: none; white-space: nowrap; }
    .MisTree a.sel { background: #316ac5; color: #fff; }
</style>
<script type="text/javascript">
    // A click on a node opens or closes the list under it and selects it; MisTree_Show selects a node
    // and opens the lists down to it.
    function MisTree_Sel() {
        var a = document.getElementsByTagName("a");
        for (var i = 0; i < a.length; i++) if (a[i].className == "sel") return a[i];
        return null;
    }
    function MisTree_Select(el) { var o = MisTree_Sel(); if (o) o.className = ""; el.className = "sel"; }
    function MisTree_Click(el) {
        var ul = el.nextSibling;
        if (ul) ul.style.display = ul.style.display == "none" ? "" : "none";
        MisTree_Select(el);
    }
    function MisTree_Show(el) {
        for (var p = el.parentNode; p; p = p.parentNode) if (p.tagName == "UL") p.style.display = "";
        MisTree_Select(el);
    }
<% if (JavaScript != "") { %>    function <%= ClientID %>_Click(el) { <%= JavaScript %>
        return false; }
<% } if (JavaScript_oncontextmenu != "") { %>    function <%= ClientID %>_Menu(el) { <%= JavaScript_oncontextmenu %>
        return false; }
<% } %></script>
<div class="MisTree"><ul><%= Tree() %></ul></div>
