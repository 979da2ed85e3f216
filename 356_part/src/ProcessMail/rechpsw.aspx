<%@ Page Language="C#" Inherits="ProcessMail_ReChPsw" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>确认密码</title>
</head>
<body>
    <form id="form1" runat="server">
        请再次输入密码: <input type="password" id="Password1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="确定" />
        <asp:Label ID="Label1" runat="server" />
    </form>
</body>
</html>
