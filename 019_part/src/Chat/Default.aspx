<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_Default" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>聊天室</title>
    <style type="text/css">
        body, td { font-size: 12px; }
        ul { list-style: none; margin: 0; padding: 2px; }
        li { cursor: pointer; padding: 1px; }
        .usermsg { cursor: default; }
    </style>
    <script type="text/javascript">
        // The old chat's client: it asks Server.aspx (065) as its actions name them.
        var ChaterUID = <%= ChaterUID %>, IsAdmin = <%= IsAdmin ? "true" : "false" %>;
        var RoomID = <%= RoomID %>, RoomName = "", TargetUID = 0, shown = 0, maxMemberId = 0, membersCount = 0;
        function ask(query, body) {
            var x = new XMLHttpRequest();
            x.open(body ? "POST" : "GET", "Server.aspx?" + query + "&r=" + Math.random(), false);
            if (body) x.setRequestHeader("Content-Type", "application/x-www-form-urlencoded");
            x.send(body || null);
            return x.responseText;
        }
        function mover(el) { el.style.backgroundColor = "#e0ecff"; }
        function mout(el) { el.style.backgroundColor = ""; }
        function mclick(el) {
            if (el.className == "roomitem") enter(el.getAttribute("rid"), el.innerText.replace(/\(\d+\)$/, ""));
            else { TargetUID = parseInt(el.getAttribute("uid"), 10); document.getElementById("target").innerText = TargetUID == ChaterUID ? "所有人" : el.innerText; if (TargetUID == ChaterUID) TargetUID = 0; }
        }
        function rooms() { document.getElementById("roomlist").innerHTML = ask("action=GetRoomList"); }
        function room() { return "RoomID=" + RoomID + "&ChaterUID=" + ChaterUID; }
        function enter(rid, name) {
            if (RoomID) leave();
            RoomID = rid; RoomName = name; maxMemberId = 0; membersCount = 0; TargetUID = 0;
            document.getElementById("roomname").innerText = name;
            ask("action=GetLogin&RoomID=" + rid);
            shown = 0;
            document.getElementById("chatbuffer").innerHTML = "<ul></ul>";
            refresh();
        }
        function leave() { if (RoomID) ask("action=GetLogout&RoomID=" + RoomID); RoomID = 0; }
        function show(li) {
            if (!li) return;
            var box = document.getElementById("chatbuffer");
            box.innerHTML = box.innerHTML.replace(/<\/ul>$/i, "") + li + "</ul>";
            box.scrollTop = box.scrollHeight;
        }
        function send() {
            var text = document.getElementById("msg").value;
            if (!RoomID) { alert("请先选择一个聊天室！"); return; }
            if (text == "") { alert("请输入要说的话！"); return; }
            ask("action=AddGeneralMessage", "RoomID=" + RoomID + "&RoomName=" + encodeURIComponent(RoomName) + "&TargetUID=" + TargetUID +
                "&IsWhisper=false&Message=" + encodeURIComponent(text));
            document.getElementById("msg").value = "";
            refresh();
        }
        function refresh() {
            if (!RoomID) return;
            // The room's message wall (every line since the room was last empty): the lines after those shown so far.
            var wall = ask("action=GetLogInMessage&" + room() + "&RoomNAME=" + encodeURIComponent(RoomName)).match(/<li[\s\S]*?(?=<li |$)/g) || [];
            show(wall.slice(shown).join(""));
            shown = wall.length;
            var list = ask("action=GetUserList1&" + room() + "&maxMemberId=" + maxMemberId + "&membersCount=" + membersCount);
            if (list) {
                document.getElementById("userlist").innerHTML = "<ul>" + list + "</ul>";
                var mids = list.match(/mid="\d+"/g) || [];
                membersCount = mids.length;
                for (var i = 0; i < mids.length; i++) maxMemberId = Math.max(maxMemberId, parseInt(mids[i].substring(5), 10));
            }
        }
        window.onload = function () { rooms(); if (IsAdmin) document.getElementById("admin").style.display = ""; setInterval(refresh, 3000); };
        window.onbeforeunload = leave;
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table width="100%" cellpadding="2" cellspacing="0">
            <tr id="CategoryPicTR" runat="server"><td colspan="3" style="background:#3a6ea5; color:#fff; height:40px"><b>聊天室</b></td></tr>
            <tr>
                <td width="160" valign="top">
                    <b>聊天室列表</b> <a href="#" onclick="rooms(); return false;">刷新</a> <a href="../ChatNew/js/Default.aspx" target="_blank">会议室</a>
                    <span id="admin" style="display:none"><a href="admin.aspx" target="_blank">管理</a></span>
                    <div id="roomlist"></div>
                </td>
                <td valign="top">
                    <b id="roomname"></b>
                    <table id="mltable" runat="server" width="100%"><tr><td>
                        <div id="chatbuffer" runat="server" style="height:320px; overflow:auto; border:1px solid #ccc"></div>
                    </td></tr></table>
                    <div id="IFTEXTAREA" runat="server">
                        对 <span id="target">所有人</span> 说：<input type="text" id="msg" size="60" onkeydown="if (event.keyCode == 13) { send(); return false; }" />
                        <input type="button" value="发送" onclick="send()" />
                    </div>
                </td>
                <td width="160" valign="top">
                    <table id="ultable" runat="server" width="100%"><tr><td>
                        <b>在线成员</b>
                        <div id="userlist" runat="server"></div>
                    </td></tr></table>
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
