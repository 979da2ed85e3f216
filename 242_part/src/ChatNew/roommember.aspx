<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_roommember" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; } #div_members span { padding-right: 8px; }</style>
    <script type="text/javascript">
        // A room's members (MembersHTML): 删除 takes the ticked ones out (Ajax MembersDel).
        var mid = <%= Convert.ToInt32(Request.QueryString["Mid"]) %>;
        function mouseover_li(el) { el.style.backgroundColor = "#e0ecff"; }
        function mouseout_li(el) { el.style.backgroundColor = ""; }
        function membersonclick(span) { var cb = span.getElementsByTagName("input")[0]; cb.checked = !cb.checked; span.style.backgroundColor = cb.checked ? "#c9dcf5" : ""; }
        function ticked(name) { var r = [], cbs = document.getElementsByName(name); for (var i = 0; i < cbs.length; i++) if (cbs[i].checked) r.push(cbs[i].value); return r; }
        function delmembers() {
            var r = ticked("cb_mb");
            if (r.length == 0) { alert("请选择要删除的成员！"); return; }
            for (var i = 0; i < r.length; i++) Chat_roommember.MembersDel(mid, parseInt(r[i], 10));
            location.reload();
        }
        // 邮件: the ticked members kept for 059's notice, which opens for the room
        function mail() {
            var r = ticked("cb_mail");
            if (r.length == 0) { alert("请选择要通知的成员！"); return; }
            Chat_roommember.MailSession(r.join(","));
            window.open("roommail.aspx?r=" + mid);
        }
        function addmembers() { var f = document.getElementById("addframe"); f.src = "roommember_add.aspx?Mid=" + mid; f.style.display = ""; }
    </script>
</head>
<body>
    <form id="from1" runat="server">
        <table width="100%">
            <tr><td id="td_members" runat="server"><div id="div_members" runat="server"></div></td></tr>
            <tr><td id="td_confirm" runat="server">
                <input type="button" id="but_add" runat="server" value="添加" onclick="addmembers()" />
                <input type="button" id="but_del" runat="server" value="删除" onclick="delmembers()" />
                <span id="span_mail" runat="server"><input type="button" id="but_mail" runat="server" value="邮件" onclick="mail()" /></span>
                <span id="span_prompt" runat="server"><input type="button" id="but_prompt" runat="server" value="提醒" onclick="Chat_roommember.PromptSession(ticked('cb_prompt').join(','))" /></span>
            </td></tr>
        </table>
        <iframe id="addframe" style="display: none" width="100%" height="330" frameborder="0"></iframe>
    </form>
</body>
</html>
