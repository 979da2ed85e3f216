<%@ Page Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Recount_recount" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>统计报表</title>
    <script type="text/javascript">
        // The chosen statistics table (Select1) of the year, area and dates, rendered by Ajax GetTableHTML.
        function ShowTable() {
            var v = function (id) { return document.getElementById(id).value; };
            var r = TWInfoManagement_Recount_recount.GetTableHTML(v("Select1"), v("StartTime"), v("EndTime"), v("Select2"), v("Select3"));
            document.getElementById("TableHTML").innerHTML = r.error ? r.error.Message : r.value;
        }
    </script>
</head>
<body>
    <form id="AjaxFileList" runat="server">
        <p>报表 <select id="Select1" runat="server">
                <option value="TZXM">投资项目</option><option value="ZZQY">增资企业</option>
                <option value="XZTZ">新增投资</option><option value="TZQY">台资企业</option>
                <option value="TSTZ">台商投资</option><option value="TBDJ">台办登记</option>
                <option value="TZDJ">投诉登记</option><option value="TSAJ">投诉案件</option></select>
            年度 <select id="Select2" runat="server"></select>
            地区 <select id="Select3" runat="server"><option value="">全部</option></select>
            从 <input type="text" id="StartTime" runat="server" size="10" /> 到 <input type="text" id="EndTime" runat="server" size="10" />
            <input type="button" value="统计" onclick="ShowTable()" />
            <asp:Button ID="ExcelButton" runat="server" Text="导出Excel" /></p>
        <div id="TableHTML"></div>
    </form>
</body>
</html>
