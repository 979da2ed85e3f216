<%@ Page Language="C#" Inherits="ChatNew_chatPerson" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>对话</title>
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // A talk of two in room r (sender s, target t; a visitor is "ws-uid-n"): what is said goes by the page's Ajax postGenMsg,
        // what was said comes from the server page (064 GetPersonMsg); the window closed ends it (ExitChatPerson, sent as a beacon).
        var mid = "<%= HttpUtility.JavaScriptStringEncode(Request.QueryString["r"]) %>", target = "<%= HttpUtility.JavaScriptStringEncode(Request.QueryString["t"]) %>",
            sender = "<%= HttpUtility.JavaScriptStringEncode(Request.QueryString["s"]) %>", chatCount = 0;
        function address(query) {
            return "Server.aspx?" + query + "&r=" + mid + "&t=" + encodeURIComponent(target) + "&s=" + encodeURIComponent(sender) + "&ran=" + Math.random();
        }
        function ask(query) {
            var x = new XMLHttpRequest();
            x.open("GET", address(query), false);
            x.send(null);
            return x.responseText;
        }
        function refresh() {
            var answer = ask("action=GetPersonMsg&chatCount=" + chatCount).split("@#<$%>~^&~*");
            if (answer.length > 1) {
                chatCount = parseInt(answer[0], 10);
                var buffer = document.getElementById("chatbuffer_ps");
                buffer.innerHTML += answer[1];
                buffer.scrollTop = buffer.scrollHeight;
            }
        }
        function send() {
            var box = EditBox(), text = box.innerHTML;
            if (text == "") return;
            ChatNew_chatPerson.postGenMsg(mid, encodeURIComponent(document.getElementById("RoomName").innerText), target, sender, encodeURIComponent(text));
            box.innerHTML = "";
            refresh();
        }
        window.onload = function () { refresh(); setInterval(refresh, 3000); };
        // a closing window may not wait for an answer (browsers drop such a request): the exit goes as a beacon
        window.onbeforeunload = function () { navigator.sendBeacon(address("action=ExitChatPerson")); };
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <b id="RoomName" runat="server"></b>：与 <b id="TargetName" runat="server"></b> 对话
        <div id="chatpane_ps" runat="server"><div id="chatbuffer_ps" runat="server" style="height: 260px; overflow: auto; border: 1px solid #aaa"></div></div>
        <uc:EditControl ID="EditControl1" runat="server" />
        <input type="button" value="发送" onclick="send()" />
    </form>
</body>
</html>
