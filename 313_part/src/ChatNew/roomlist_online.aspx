<%@ Page Language="C#" Inherits="ChatNew_roomlist_online" %>
<%@ Register Src="~/Control/UserTree/UserTree_chat.ascx" TagPrefix="uc" TagName="UserTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body { font-size: 12px; margin: 2px; }</style>
    <script type="text/javascript">
        // Who is online (149's tree, _CheckUser "ol"); one clicked is asked to a talk (064 SetChatPerson, the system room
        // 3Hmis在线用户交流), whose window (009) opens at once.
        function chat_ol(obj, uid) {
            if (obj.Uid == uid) return;
            var x = new XMLHttpRequest();
            x.open("GET", "Server.aspx?action=SetChatPerson&r=-1&t=" + obj.Uid + "&s=" + uid + "&ran=" + Math.random(), false);
            x.send(null);
            var answer = x.responseText.split(",");
            if (answer[0] == "1") window.open("chatPerson.aspx?r=" + answer[1] + "&t=" + obj.Uid + "&s=" + uid, "person" + obj.Uid);
            else alert("已向【" + obj.CName + "】发起过对话请求！");
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        在线用户
        <uc:UserTree ID="UserGTree_chat1" runat="server" />
    </form>
</body>
</html>
