<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_DataInfoAll" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤查询</title>
    <script type="text/javascript">
        // A group (no "└", not 全部用户 0) opens ViewGroup, a user ViewPerson; the other kinds 334's LeaveInfo of that date.
        function view() {
            var s = document.getElementById("Select1"), o = s.options[s.selectedIndex], k = document.getElementById("Select2").value;
            if (o.value == "-1") { alert(o.text); return; }
            if (k != "View")
                location.href = "LeaveInfo.aspx?XUID=" + o.value + "&Date=" + encodeURIComponent(document.getElementById("DateInput").value) + "&Type=" + k;
            else if (o.value == "0")
                location.href = "Month.aspx";
            else
                location.href = (o.text.charAt(0) == "└" ? "ViewPerson.aspx" : "ViewGroup.aspx") + "?XUID=" + o.value;
        }
    </script>
</head>
<body>
    <form id="FrmUMger" runat="server">
        <select id="Select1" runat="server" size="15"></select>
        <select id="Select2" runat="server">
            <option value="View">考勤信息</option>
            <option value="Leave">请假</option>
            <option value="Travel">出差</option>
            <option value="TimeInfo">工作时段</option>
        </select>
        <input id="DateInput" type="text" runat="server" size="12" /> 至 <input id="DateInput2" type="text" runat="server" size="12" />
        <input type="button" value="查看" onclick="view()" />
    </form>
</body>
</html>
