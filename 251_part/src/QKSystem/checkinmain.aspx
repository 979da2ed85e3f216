<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_CheckinMain" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤</title>
    <script type="text/javascript">
        // Another day's records (ifright) or week's plans (IFRAME1): the date moved by the page's Ajax GetDate.
        function moveDay(i) {
            var d = document.getElementById("DateInput");
            d.value = i == 0 ? QKSystem_CheckinMain.GetDateString().value : QKSystem_CheckinMain.GetDate(d.value, i).value;
            document.getElementById("ifright").src = "PerSonDateInfo.aspx?DateTime=" + encodeURIComponent(d.value);
        }
        function moveWeek(i) {
            var w = document.getElementById("InputWeek");
            w.value = QKSystem_CheckinMain.GetDate(w.value, i).value;
            document.getElementById("IFRAME1").src = "WorkTimeInfoImg.aspx?DateTime=" + encodeURIComponent(w.value) + "&XUID=<%= Request.QueryString["XUID"] %>";
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div><b><asp:Label ID="Cat_Name" runat="server" Text="考勤" /></b></div>
        <table cellpadding="4">
            <tr>
                <td>姓名: <asp:Label ID="UserCName" runat="server" /></td>
                <td>工号: <asp:Label ID="WorkId" runat="server" /></td>
                <td>部门: <asp:Label ID="SZBM" runat="server" /></td>
                <td>职务: <asp:Label ID="DRZW" runat="server" /></td>
                <td><%= DateTime.Now.ToLongDateString() %><asp:Label ID="Week" runat="server" /></td>
            </tr>
        </table>
        <input type="hidden" id="Time" runat="server" />
        <div>
            <input type="button" id="Button1" runat="server" value="签到" />
            <input type="button" id="Button2" runat="server" value="签退" />
            <span id="tongji" runat="server">
                <a href="DataInfoAll.aspx">考勤查询</a>
                <a href="ViewPerson.aspx?XUID=<%= Request.QueryString["XUID"] %>">我的考勤</a>
            </span>
        </div>
        <div>
            <input type="button" id="Button3" runat="server" value="前一天" onclick="moveDay(-1)" />
            <input type="text" id="DateInput" runat="server" readonly="readonly" size="12" />
            <input type="button" id="Button4" runat="server" value="后一天" onclick="moveDay(1)" />
            <input type="button" value="今天" onclick="moveDay(0)" />
        </div>
        <iframe id="ifright" runat="server" width="100%" height="220" frameborder="0"></iframe>
        <div>
            <input type="hidden" id="InputWeek" runat="server" />
            <input type="button" value="上一周" onclick="moveWeek(-7)" />
            <input type="button" value="下一周" onclick="moveWeek(7)" />
        </div>
        <iframe id="IFRAME1" runat="server" width="100%" height="260" frameborder="0"></iframe>
    </form>
</body>
</html>
