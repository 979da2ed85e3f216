<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_Admin" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>聊天室管理</title>
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // The rooms come from the page's Ajax method RoomListHtml; a row clicked is the room the buttons act on.
        var Selected = null;
        function MVItem(tr) { if (tr != Selected) tr.style.backgroundColor = "#eef3fb"; }
        function MOItem(tr) { if (tr != Selected) tr.style.backgroundColor = ""; }
        function HLItem(tr) { if (Selected) Selected.style.backgroundColor = ""; Selected = tr; tr.style.backgroundColor = "#c9dcf5"; }
        function RefreshRoomList(action, mid) { Selected = null; document.getElementById("roomlist").innerHTML = Chat_Admin.RoomListHtml().value; }
        function mid() { if (!Selected) { alert("请先选择一个聊天室！"); return 0; } return Selected.getAttribute("Mid"); }
        function dialog(url, width, height) { showModalDialog(url, window, "dialogWidth:" + width + "px;dialogHeight:" + height + "px"); }
        function addRoom() { dialog("UpdateRoom.aspx?action=add&Mid=0&" + Math.random(), 420, 360); }
        function updRoom() { var m = mid(); if (m) dialog("UpdateRoom.aspx?action=upd&Mid=" + m + "&" + Math.random(), 420, 360); }
        function delRoom() {
            var m = mid();
            if (m && confirm("确定删除聊天室 " + Selected.getAttribute("MName") + " 吗？")) { Chat_Admin.DeleteAChatRoom(parseInt(m, 10)); RefreshRoomList("del", m); }
        }
        function openRoom(page) { var m = mid(); if (m) window.open(page + "?Mid=" + m); }
    </script>
</head>
<body onload="RefreshRoomList('', 0)">
    <form id="form1" runat="server">
        <table width="100%">
            <tr id="CategoryPicTR" runat="server"><td style="background:#3a6ea5; color:#fff; height:40px"><b>聊天室管理</b></td></tr>
            <tr><td>
                <input type="button" value="新建" onclick="addRoom()" />
                <input type="button" value="修改" onclick="updRoom()" />
                <input type="button" value="删除" onclick="delRoom()" />
                <input type="button" value="基本信息" onclick="openRoom('RoomBaseInfo.aspx')" />
                <input type="button" value="聊天记录" onclick="openRoom('MessageList.aspx')" />
                <input type="button" value="样式" onclick="openRoom('RoomStyle.aspx')" />
            </td></tr>
            <tr><td><div id="roomlist"></div></td></tr>
        </table>
    </form>
</body>
</html>
