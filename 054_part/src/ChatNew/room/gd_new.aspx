<%@ Page Language="C#" Inherits="ChatNew_room_gd_new" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // A filed room's entry (123) given more extras by the page's Ajax addExt: the records between two dates, the news, the
        // members. 057's 追加归档 (its frame); a room not filed: an alert, and back to the room's details.
        var mid = <%= Convert.ToInt32(Request.QueryString["r"]) %>;
        function exitGD() { location.href = "../roominfo_view.aspx?r=" + mid; }
        function addext() {
            var cid = parseInt(document.getElementById("hid_cid").value, 10), types = ["record", "news", "members"], done = 0;
            types.forEach(function (t) {
                if (!document.getElementById("cb_" + t).checked) return;
                var res = ChatNew_room_gd_new.addExt(cid, mid, document.getElementById("sdate").value, document.getElementById("edate").value, t);
                if (res.error) alert(res.error.Message); else done++;
            });
            alert(done == 0 ? "未选择归档内容！" : "归档成功！");
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div>文件：<b id="b_subject" runat="server"></b> 位置：<span id="Mfilepath" runat="server"></span> <span id="Mrecordsize" runat="server"></span></div>
        <div id="div_gd_new" runat="server">
            <input type="checkbox" id="cb_record" checked="checked" />会议记录 自 <input type="text" id="sdate" size="10" /> 至 <input type="text" id="edate" size="10" /><br />
            <input type="checkbox" id="cb_news" />会议公告 <input type="checkbox" id="cb_members" />会议成员
        </div>
        <div id="div_ot_opr" runat="server"><input type="button" id="but_confirmgd" runat="server" value="归档" onclick="addext()" /></div>
        <input type="hidden" id="hid_cid" runat="server" />
    </form>
</body>
</html>
