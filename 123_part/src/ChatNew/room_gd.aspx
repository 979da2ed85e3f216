<%@ Page Language="C#" Inherits="ChatNew_room_gd" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // A room's records filed (归档) as an entry of an archive category (Text_PID, picked in 055's tree, framed in div_MisTree),
        // those between the two dates; a room filed before: its entry deleted (1) or kept (2) first. 057's 归档 tab.
        function $(id) { return document.getElementById(id); }
        function browse() { $("div_MisTree").style.display = ""; }
        // Filed: the page asked afresh (a GET: a reload would post the filing again), showing the room's entry.
        function exitGD() { location.replace(location.pathname + location.search); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div id="div_gd_first" runat="server">会议：<b id="b_MName" runat="server"></b></div>
        <div id="div_gdagin" runat="server">
            已归档：<span id="span_subject" runat="server"></span> <input type="text" id="text_lastpath" runat="server" readonly="readonly" /><br />
            <input type="radio" id="radiobut_1" runat="server" name="radiobutton1" value="1" />删除之前归档
            <input type="radio" id="radiobut_2" runat="server" name="radiobutton1" value="2" />保留之前归档
        </div>
        <div id="div_gd_left" runat="server">
            记录自 <input type="text" id="Txet_StartDate" runat="server" size="10" /> 至 <input type="text" id="Txet_EndDate" runat="server" size="10" /><br />
            归档目录 <input type="text" id="text_newpath" runat="server" readonly="readonly" />
            <input type="hidden" id="Text_PID" runat="server" /><input type="hidden" id="Text_CID" runat="server" />
            <input type="button" id="but_browseMisTree" runat="server" value="浏览" onclick="browse()" />
            <asp:Button ID="but_confirmgd" runat="server" Text="归档" OnClick="but_confirmgd_Click" />
        </div>
        <div id="div_MisTree" style="display: none"><iframe src="room_MisTree.aspx?type=roomgd&Mid=<%= Convert.ToInt32(Request.QueryString["r"]) %>" width="100%" height="260" frameborder="0"></iframe></div>
    </form>
</body>
</html>
