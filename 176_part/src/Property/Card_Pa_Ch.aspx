<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_Pa_Ch" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改状态</title>
</head>
<body>
    <form id="Form_Pach" runat="server">
        <p>状态: <asp:TextBox ID="txtState" runat="server" /></p>
        <p>描述: <asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" Rows="3" /></p>
        <asp:Button ID="butSubmit" runat="server" Text="确定" />
    </form>
</body>
</html>
