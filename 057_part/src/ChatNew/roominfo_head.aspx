<%@ Page Language="C#" Inherits="ChatNew_roominfo_head" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; } .tab { cursor: pointer; display: inline; padding: 0 6px; color: #1a4f9c; }</style>
    <script type="text/javascript">
        // A room's header in 221's frame: its name and tabs (details 058, members 242, styles 062, records 061, filing 123 and 054) showing in the
        // frame below; 删除 (an ended room) deletes it through the server page (064 DelRoom). r=-1: a new room's details.
        // 聊天记录 opens 061 with its search's names, keyword and dates (m1, m2, keyword, sdate, edate), which it reads: none, all the records.
        var r = <%= Convert.ToInt32(Request.QueryString["r"]) %>;
        function show(page) { document.getElementById("roomframe").src = page; }
        function roomrecord_person_a() { show("roomrecord_view.aspx?r=" + r + "&type=person&view=admin&m1=&m2=&keyword=&sdate=&edate="); }
        function delroom() {
            if (!confirm("确定删除该会议？")) return;
            var x = new XMLHttpRequest();
            x.open("GET", "Server.aspx?action=DelRoom&r=" + r + "&ran=" + Math.random(), false);
            x.send(null);
            parent.location.reload();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table width="100%">
            <tr>
                <td><b id="span_rn" runat="server"></b></td>
                <td id="td_opr" runat="server" align="right">
                    <span class="tab" onclick="show('roominfo_view.aspx?r=' + r)">基本信息</span>
                    <div id="div_members" runat="server" class="tab" onclick="show('roommember.aspx?Mid=' + r)">成员</div>
                    <div id="div_css" runat="server" class="tab" onclick="show('roomstyle_view.aspx?action=show&r=' + r)">样式</div>
                    <a id="a_roomrecord" runat="server" class="tab" href="javascript:void(0)" onclick="show('roomrecord_view.aspx?r=' + r + '&type=group&view=admin&m1=&m2=&keyword=&sdate=&edate=')">聊天记录</a>
                    <span class="tab" onclick="show('room_gd.aspx?r=' + r)">归档</span>
                    <span class="tab" onclick="show('room/gd_new.aspx?r=' + r)">追加归档</span>
<span id="span_del" runat="server" class="tab" onclick="delroom()">删除</span>
                </td>
            </tr>
        </table>
        <iframe id="roomframe" name="roomframe" src="roominfo_view.aspx?r=<%= Convert.ToInt32(Request.QueryString["r"]) %>" width="100%" height="360" frameborder="0"></iframe>
    </form>
</body>
</html>
