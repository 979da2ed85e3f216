<%@ Page Language="C#" Inherits="chatNew_RoomList" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>会议管理</title>
    <style type="text/css">body, td { font-size: 12px; } ul { list-style: none; margin: 0; padding: 2px; } li { cursor: pointer; } .Mname2 { color: #888; }</style>
    <script type="text/javascript">
        // The rooms the user made (GetRoomListAdmin); a room clicked shows its header and tabs (057) beside the list, 新建会议 a new one's.
        function mouseover_li(li) { li.style.backgroundColor = "#e0ecff"; }
        function mouseout_li(li) { li.style.backgroundColor = ""; }
        function roomclick(li) { document.getElementById("roominfo").src = "roominfo_head.aspx?r=" + li.id; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table width="100%">
            <tr>
                <td valign="top" width="200"><ul id="roomlist" runat="server"></ul><input type="button" id="add" runat="server" value="新建会议" onclick="document.getElementById('roominfo').src = 'roominfo_head.aspx?r=-1'" /></td>
                <td valign="top"><iframe id="roominfo" name="roominfo" width="100%" height="400" frameborder="0"></iframe></td>
            </tr>
        </table>
    </form>
</body>
</html>
