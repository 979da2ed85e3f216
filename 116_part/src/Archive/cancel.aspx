<%@ Page Language="C#" AutoEventWireup="false" Inherits="Archive_cancle" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>注销</title>
    <base target="_self" />
</head>
<body>
    <form id="Form1" runat="server">
        注销该条目的档号?
        <asp:Button ID="Button1" runat="server" Text="注销" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
