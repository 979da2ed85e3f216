<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_EditHour" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改工时</title>
</head>
<body>
    <form id="form1" runat="server">
        应上时数: <input id="Text1" type="text" runat="server" /><br />
        加班时数: <input id="Text2" type="text" runat="server" /><br />
        请假时数: <input id="Text3" type="text" runat="server" /><br />
        说明: <textarea id="TextArea1" rows="3" cols="30" runat="server"></textarea><br />
        <input id="Button1" type="button" value=" 确 定 " runat="server" />
    </form>
</body>
</html>
