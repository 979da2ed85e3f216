<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_LeaveInfo_add" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>请假记录</title>
</head>
<body>
    <form id="form1" runat="server">
        <fieldset>
            <legend>请假添加/修改</legend>
            成员名称: <input id="UserName" type="text" readonly="readonly" runat="server" /><br />
            事由: <input id="WName" type="text" runat="server" /><br />
            类别: <select id="Select1" runat="server"></select><br />
            开始: <input id="StartDate" type="text" runat="server" /> <input id="StartTime" type="text" value="8:00" runat="server" /><br />
            结束: <input id="EndDate" type="text" runat="server" /> <input id="EndTime" type="text" value="17:00" runat="server" /><br />
            时数: <input id="Hour1" type="text" value="0" runat="server" />
        </fieldset>
        <fieldset>
            <legend>原记录</legend>
            开始: <input id="StartDate2" type="text" runat="server" /> <input id="StartTime2" type="text" runat="server" /><br />
            结束: <input id="EndDate2" type="text" runat="server" /> <input id="EndTime2" type="text" runat="server" /><br />
            时数: <input id="Hour2" type="text" runat="server" />
        </fieldset>
        <input id="Button1" type="button" value=" 确 定 " runat="server" />
        <input id="Button2" type="button" value=" 取 消 " runat="server" />
    </form>
</body>
</html>
