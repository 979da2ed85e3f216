<%@ Page Language="C#" Inherits="ChatNew_roomrecord_view" %>
<%@ Register Src="~/PropertyTest/PagesControl.ascx" TagPrefix="uc" TagName="PagesControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; } .div_datetip { font-weight: bold; margin-top: 4px; }</style>
    <script type="text/javascript">
        // What was said in room r (type group or person; view admin: found by 查询's names, keyword and dates), a page at a
        // time (204's pager) from the server page (064 GetRecord2); ticked records deleted by the page's Ajax RecordDel.
        var q = <%= "\"" + HttpUtility.JavaScriptStringEncode(Request.Url.Query) + "\"" %>;
        function param(n) { var m = new RegExp("[?&]" + n + "=([^&]*)").exec(q); return m ? m[1] : ""; }
        function load() {
            var x = new XMLHttpRequest();
            x.open("GET", "Server.aspx?action=GetRecord2&r=" + param("r") + "&pageId=<%= pageindex %>&type=" + param("type") + "&view=" + param("view") +
                "&m1=" + param("m1") + "&m2=" + param("m2") + "&keyword=" + param("keyword") + "&sdate=" + param("sdate") + "&edate=" + param("edate") + "&ran=" + Math.random(), false);
            x.send(null);
            document.getElementById("record").innerHTML = x.responseText;
        }
        function find() {
            var e = function (id) { return encodeURIComponent(encodeURIComponent(document.getElementById(id).value)); };
            location.href = "roomrecord_view.aspx?r=" + param("r") + "&type=" + param("type") + "&view=" + param("view") + "&m1=" + e("text_m1") + "&m2=" + e("text_m2") +
                "&keyword=" + e("text_keyword") + "&sdate=" + e("text_sdate") + "&edate=" + e("text_edate");
        }
        function hide_record(el) { }
        // A record clicked ticks its box; a click on the box itself has ticked it already.
        function click_div_a(div) { var cb = div.getElementsByTagName("input")[0]; if (cb && event.target != cb) cb.checked = !cb.checked; }
        function click_div_g(div) { }
        function delrecords() {
            var divs = document.getElementById("record").getElementsByTagName("div");
            for (var i = 0; i < divs.length; i++) { var cb = divs[i].firstChild; if (cb && cb.type == "checkbox" && cb.checked) ChatNew_roomrecord_view.RecordDel(parseInt(divs[i].id, 10)); }
            // The page shown again on the same page of the pager, with no count kept: 061 reads the records afresh into the session.
            document.getElementById("hid_RecordCount").value = "";
            PagesControl_go(<%= pageindex %>);
        }
        window.onload = load;
    </script>
</head>
<body>
    <form id="form1" runat="server">
        成员 <input type="text" id="text_m1" runat="server" size="8" /> <input type="text" id="text_m2" runat="server" size="8" />
        关键字 <input type="text" id="text_keyword" runat="server" size="8" />
        日期 <input type="text" id="text_sdate" runat="server" size="10" />-<input type="text" id="text_edate" runat="server" size="10" />
        <input type="button" value="查询" onclick="find()" /> <input type="button" value="删除" onclick="delrecords()" />
        <input type="hidden" id="hid_RecordCount" runat="server" />
        <div id="record" runat="server"></div>
        <uc:PagesControl ID="PagesControl1" runat="server" />
    </form>
</body>
</html>
