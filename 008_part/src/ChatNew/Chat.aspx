<%@ Page Language="C#" Inherits="ChatNew_Chat" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>会议室</title>
    <style type="text/css">body, td { font-size: 12px; } ul { list-style: none; margin: 0; padding: 2px; } li { cursor: pointer; }</style>
    <script type="text/javascript">
        // A room of the new chat: what is said comes from the server page (064) by GetMsg, who is in by UserList;
        // 发送 posts PostMsg; the owner edits the news through the page's Ajax UpdateRoomNews.
        var mid = <%= mid %>, muid = <%= muid %>, chatCount = 0;
        function ask(query) {
            var x = new XMLHttpRequest();
            x.open("GET", "Server.aspx?" + query + "&ran=" + Math.random(), false);
            x.send(null);
            return x.responseText;
        }
        function refresh() {
            var answer = ask("action=GetMsg&r=" + mid + "&u=" + muid + "&chatCount=" + chatCount), sep = "@#<$%>~^&~*";
            if (answer.indexOf(sep) > 0) {
                chatCount = parseInt(answer.substring(0, answer.indexOf(sep)), 10);
                var buffer = document.getElementById("chatbuffer");
                buffer.innerHTML += answer.substring(answer.indexOf(sep) + sep.length);
                buffer.scrollTop = buffer.scrollHeight;
            }
            document.getElementById("userlist").innerHTML = ask("action=UserList&r=" + mid);
        }
        function send() {
            var box = EditBox(), text = box.innerHTML;
            if (text == "") return;
            ask("action=PostMsg&r=" + mid + "&u=" + muid + "&rn=" + encodeURIComponent(encodeURIComponent(document.getElementById("RoomName").innerText)) + "&t=" + encodeURIComponent(encodeURIComponent(text)));
            box.innerHTML = "";
            refresh();
        }
        function userclick(li) { }
        function editnews() {
            var news = prompt("会议公告", document.getElementById("roomnews").innerText);
            if (news != null) document.getElementById("roomnews").innerText = ChatNew_Chat.UpdateRoomNews(mid, muid, news).value;
        }
        window.onload = function () { refresh(); setInterval(refresh, 3000); };
        // a closing window may not wait for an answer (browsers drop such a request): the exit goes as a beacon
        window.onbeforeunload = function () { navigator.sendBeacon("Server.aspx?action=ExitRoom&r=" + mid + "&u=" + muid); };
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <b id="RoomName" runat="server"></b>
        <table width="100%">
            <tr>
                <td valign="top"><div id="chatpane" runat="server"><div id="chatbuffer" runat="server" style="height: 300px; overflow: auto; border: 1px solid #aaa"></div></div></td>
                <td valign="top" width="180"><div id="userpane" runat="server">
                    公告 <span id="opmnews" runat="server" style="visibility: hidden"><a href="javascript:editnews()">修改</a></span>
                    <div id="roomnews" runat="server"></div>
                    在线成员 <ul id="userlist" runat="server"></ul>
                </div></td>
            </tr>
        </table>
        <uc:EditControl ID="EditControl1" runat="server" />
        <input type="button" id="send_btn" value="发送" onclick="send()" />
    </form>
</body>
</html>
