<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_StopProcess" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>终止流程</title>
</head>
<body>
    <form id="form1" runat="server">
        <p>终止原因:</p>
        <textarea id="TextArea1" runat="server" rows="6" cols="50"></textarea>
        <p><asp:Button ID="button" runat="server" Text="终止流程" /> <input type="button" value="取消" onclick="parent.window.close();" /></p>
    </form>
</body>
</html>
