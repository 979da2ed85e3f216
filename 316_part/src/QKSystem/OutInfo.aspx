<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_OutInfo" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>外出登记</title>
</head>
<body>
    <form id="form1" runat="server">
        <div>时间: <asp:Label ID="Time" runat="server" /></div>
        <div>事由<br /><textarea id="TextArea1" runat="server" cols="30" rows="5"></textarea></div>
        <input type="button" id="Button1" runat="server" value="确定" />
    </form>
</body>
</html>
