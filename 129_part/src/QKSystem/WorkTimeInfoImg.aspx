<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_WorkTimeInfoImgPage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>工作时段</title>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr><td><asp:Label ID="X0" runat="server" /></td><td><asp:Label ID="Label0" runat="server" /></td></tr>
            <tr><td><asp:Label ID="X1" runat="server" /></td><td><asp:Label ID="Label1" runat="server" /></td></tr>
            <tr><td><asp:Label ID="X2" runat="server" /></td><td><asp:Label ID="Label2" runat="server" /></td></tr>
            <tr><td><asp:Label ID="X3" runat="server" /></td><td><asp:Label ID="Label3" runat="server" /></td></tr>
            <tr><td><asp:Label ID="X4" runat="server" /></td><td><asp:Label ID="Label4" runat="server" /></td></tr>
            <tr><td><asp:Label ID="X5" runat="server" /></td><td><asp:Label ID="Label5" runat="server" /></td></tr>
            <tr><td><asp:Label ID="X6" runat="server" /></td><td><asp:Label ID="Label6" runat="server" /></td></tr>
        </table>
        <asp:Label ID="PM_Title" runat="server" />
        <asp:Label ID="PM_Table" runat="server" />
    </form>
</body>
</html>
