<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_Find_cFind" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>按责任者查找</title>
    <base target="_self" />
    <script type="text/javascript">
        // The start date of the last "days" days up to the end date (0: no limit, the earliest date the server keeps).
        function lastDays(days) {
            var d = new Date(document.getElementById("enddate").value);
            if (isNaN(d)) d = new Date();
            d.setDate(d.getDate() - days);
            document.getElementById("startdate").value = days == 0 ? "1/1/1900" : (d.getMonth() + 1) + "/" + d.getDate() + "/" + d.getFullYear();
        }
    </script>
</head>
<body>
    <%-- A start left empty is no limit, as 不限. --%>
    <form id="form1" runat="server" onsubmit="if (!this.startdate.value) lastDays(0);">
        <div>查找范围：<asp:Label ID="Path" runat="server" /></div>
        <div>责任者：<input type="text" id="writer" runat="server" /></div>
        <div>从<input type="text" id="startdate" size="10" value="1/1/1900" runat="server" />到<input type="text" id="enddate" size="10" runat="server" /></div>
        <div>
            <input type="radio" id="el1" name="el" runat="server" onclick="lastDays(7)" />一周
            <input type="radio" id="el2" name="el" runat="server" onclick="lastDays(31)" />一月
            <input type="radio" id="el3" name="el" runat="server" onclick="lastDays(92)" />三月
            <input type="radio" id="el4" name="el" runat="server" onclick="lastDays(183)" />半年
            <input type="radio" id="el5" name="el" runat="server" onclick="lastDays(365)" />一年
            <input type="radio" id="el6" name="el" checked runat="server" onclick="lastDays(0)" />不限
        </div>
        <div><input type="checkbox" id="Category" checked runat="server" />分类
            <input type="checkbox" id="Entry" checked runat="server" />条目</div>
        <div>
            <input type="radio" id="Pzed" name="R1" value="0" runat="server" />已批准
            <input type="radio" name="R1" value="1" />审批中
            <input type="radio" id="NoPz" name="R1" checked runat="server" />不限
        </div>
        <div><input type="checkbox" id="Jyed" runat="server" />已借阅
            <input type="checkbox" id="Jying" runat="server" />借阅中</div>
        <asp:Button ID="Button1" runat="server" Text="查找" />
    </form>
</body>
</html>
