<%@ Page Language="C#" Inherits="ChatNew_js_Default" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>会议室</title>
    <style type="text/css">
        body, td { font-size: 12px; }
        .roomentran { border: 1px solid #9bb8e0; margin: 3px; padding: 3px; cursor: pointer; }
        .mn_div { font-weight: bold; }
    </style>
    <script type="text/javascript">
        // The new chat's entry: the user's id and this window's session number; the rooms open to him come from
        // the server page (064), a room entered (LoginRoom) opens 008's room page.
        var uid = "<%= uid %>", session = "<%= session %>", IsQUATATIX = <%= IsQUATATIX ? "true" : "false" %>;
        function ask(query) {
            var x = new XMLHttpRequest();
            x.open("GET", "../Server.aspx?" + query + "&ran=" + Math.random(), false);
            x.send(null);
            return x.responseText;
        }
        function rooms() { document.getElementById("roomlist").innerHTML = ask("action=RoomShowList&u=" + uid); }
        function roomdivclick(el) {
            var answer = ask("action=LoginRoom&r=" + el.id + "&uid=" + uid + "&ucname=" + encodeURIComponent(document.getElementById("cname").value));
            if (answer == "1") window.open("../Chat.aspx?r=" + el.id + "&u=" + uid, "room" + el.id + "_" + session);
            else alert("你不是会议【" + answer + "】的成员，不能进入！");
        }
        // A talk someone asks for (GetMsgBox of each system room: -1 the users', -2 and -3 the visitors' 销售 and 技术支持):
        // accepted, its window (009) opens; else refused.
        function msgbox() {
            for (var r = -1; r >= -3; r--) {
                var box = ask("action=GetMsgBox&r=" + r + "&u=" + uid).split(",");
                if (box[0] != "1") continue;
                if (confirm("【" + box[2] + "】请求与你交谈！")) {
                    var room = ask("action=AcceptChatPerson&r=" + r + "&t=" + box[1] + "&s=" + uid);
                    window.open("../chatPerson.aspx?r=" + room + "&t=" + box[1] + "&s=" + uid, "person" + box[1]);
                } else ask("action=RefuseChatPerson&r=" + r + "&t=" + box[1] + "&s=" + uid);
            }
        }
        window.onload = function () { rooms(); setInterval(msgbox, 5000); };
    </script>
</head>
<body>
    <iframe id="top" src="../Def_top.aspx" width="100%" height="40" frameborder="0"></iframe>
    <input type="hidden" id="cname" value="<%= HttpUtility.HtmlAttributeEncode(ClsPub.curCName) %>" />
    <table width="100%">
        <tr>
            <td valign="top" width="60%">
                <b>会议室</b> <a href="javascript:rooms()">刷新</a> <a href="../RoomList.aspx" target="_blank">会议管理</a>
                <div id="roomlist"></div>
            </td>
            <td valign="top"><iframe id="online" src="../roomlist_online.aspx" width="100%" height="340" frameborder="0"></iframe></td>
        </tr>
    </table>
</body>
</html>
