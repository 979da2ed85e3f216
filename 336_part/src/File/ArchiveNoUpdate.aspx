<%@ Page Language="C#" AutoEventWireup="false" Inherits="ArchiveNoUpdate" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改档号</title>
    <base target="_self" />
</head>
<body style="font-size: 12px">
    <form id="Form1" runat="server">
        <div>位置: <asp:Label ID="Path" runat="server" /></div>
        <div>题名: <asp:Label ID="Subject" runat="server" /></div>
        <div>原档号: <asp:Label ID="ArchiveNO" runat="server" /></div>
        <div>新档号: <asp:TextBox ID="TextBox1" runat="server" /></div>
        <asp:Button ID="Button2" runat="server" Text="确定" />
        <asp:Button ID="Button1" runat="server" Text="继续" style="display:none" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
    <%-- The duplicate number's confirm clicks the button once the form and the hidden fields and scripts after it are
         written; shown for that answer only. --%>
    <asp:Label ID="Js" runat="server" EnableViewState="false" />
</body>
</html>
