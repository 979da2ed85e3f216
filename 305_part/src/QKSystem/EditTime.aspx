<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_EditTime" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改打卡时间</title>
</head>
<body>
    <form id="form1" runat="server">
        <div>时段
            <select id="Select1" runat="server">
                <option value="1">第一时段</option>
                <option value="2">第二时段</option>
                <option value="3">第三时段</option>
                <option value="4">第四时段</option>
            </select>
            <select id="Select2" runat="server">
                <option value="1">上班</option>
                <option value="2">下班</option>
            </select>
        </div>
        <div>时间 <input type="text" id="Text1" runat="server" value="09:00" size="8" /></div>
        <div>说明<br /><textarea id="TextArea1" runat="server" cols="30" rows="4"></textarea></div>
        <input type="button" id="Button1" runat="server" value="确定" />
    </form>
</body>
</html>
