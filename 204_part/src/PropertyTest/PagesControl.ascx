<%@ Control Language="C#" AutoEventWireup="false" Inherits="PropertyTest_PagesControl" %>
<script type="text/javascript">
    // A page number clicked (or typed into the prompt of n/m页) goes to Go's postback as nPageInde, from 0.
    function mouseclick(el) { PagesControl_go(parseInt(el.innerHTML, 10) - 1); }
    function mouseover(el) { el.style.textDecoration = "underline"; }
    function mouseout(el) { el.style.textDecoration = "none"; }
    function dblclick(el, index, count) {
        var n = parseInt(prompt("转到第几页 (1-" + count + ")", index + 1), 10);
        if (n >= 1 && n <= count) PagesControl_go(n - 1);
    }
    function PagesControl_go(i) {
        document.getElementById("<%= nPageInde.ClientID %>").value = i;
        <%= Page.ClientScript.GetPostBackEventReference(Go, "") %>;
    }
</script>
<style type="text/css">
    .Page_cl_se { font-weight: bold; padding: 0 3px; } .Page_cl_out { cursor: pointer; padding: 0 3px; } .Page_sl { padding: 0 3px; }
</style>
<span id="BarGru" runat="server"></span>
<input type="hidden" id="nPageInde" runat="server" />
<asp:LinkButton ID="Go" runat="server" style="display:none" />
