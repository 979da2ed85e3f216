<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_CheckLeave" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>请假查询</title>
</head>
<body>
    <form id="Form1" runat="server">
        <a href="checkcard.aspx">返回</a> <a href="#" onclick="window.open('leave.aspx', 'leave', 'width=420,height=300'); return false;">请假登记</a>
        <p>
            <input type="radio" name="RadioGroup" value="1" />按月
            <select id="Select1" runat="server"><option value="1">1月</option><option value="2">2月</option><option value="3">3月</option><option value="4">4月</option><option value="5">5月</option><option value="6">6月</option><option value="7">7月</option><option value="8">8月</option><option value="9">9月</option><option value="10">10月</option><option value="11">11月</option><option value="12">12月</option></select>
            <input type="radio" name="RadioGroup" value="2" checked="checked" />按日
            <input type="text" id="Text1" runat="server" />
            <input type="button" id="Button1" runat="server" value="查询" onserverclick="Button1_ServerClick" />
        </p>
        <asp:DataGrid ID="DataGrid1" runat="server" />
    </form>
</body>
</html>
