<%@ Page Language="C#" AutoEventWireup="true" Inherits="TWInfoManagement_investment" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>投资情况</title>
    <script type="text/javascript">
        // The investments of enterprise entry CID (Ajax DTTzInfo); 新增 and a row's 修改 open investmentOpr.aspx below,
        // which calls refreshPgee when it has saved or deleted.
        var cid = <%= Convert.ToInt64(Request.QueryString["CID"]) %>;
        function esc(t) { return String(t == null ? "" : t).replace(/&/g, "&amp;").replace(/</g, "&lt;"); }
        function refreshPgee() {
            var t = TWInfoManagement_investment.DTTzInfo(cid).value, h = "";
            for (var i = 0; i < t.Rows.length; i++) {
                var r = t.Rows[i];
                h += "<tr><td>" + esc(r.Seq) + "</td><td>" + esc(r.TzXM) + "</td><td>" + esc(r.TzDw) + "</td><td>" + esc(r.TzJe1) + "</td><td>" + esc(r.TzJe2) +
                    "</td><td>" + esc(r.TzJe3) + "</td><td>" + esc(r.TzJe4) + "</td><td><a href=\"#\" onclick=\"opr('upd&ID=" + r.ID + "');return false;\">修改</a></td></tr>";
            }
            document.getElementById("TzList").innerHTML = h;
            document.getElementById("TzOpr").src = "about:blank";
        }
        function opr(action) { document.getElementById("TzOpr").src = "investmentOpr.aspx?CID=" + cid + "&action=" + action; }
    </script>
</head>
<body onload="refreshPgee()">
    <span id="span_opr" runat="server"><a href="#" onclick="opr('add');return false;">新增</a></span>
    <table border="1">
        <thead><tr><th>序号</th><th>投资项目</th><th>单位</th><th>金额1</th><th>金额2</th><th>金额3</th><th>金额4</th><th></th></tr></thead>
        <tbody id="TzList"></tbody>
    </table>
    <iframe id="TzOpr" width="100%" height="300" frameborder="0"></iframe>
</body>
</html>
