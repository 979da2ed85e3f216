<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_PerSonDateInfo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>当日考勤</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" Width="100%">
            <Columns>
                <asp:BoundColumn DataField="TimeName" HeaderText="时段" />
                <asp:BoundColumn DataField="CheckIn" HeaderText="上班" />
                <asp:BoundColumn DataField="CheckOut" HeaderText="下班" />
                <asp:BoundColumn DataField="Des" HeaderText="状态" />
            </Columns>
        </asp:DataGrid>
        <div><asp:Label ID="Hour" runat="server" /></div>
        <div><asp:Label ID="Des" runat="server" /></div>
    </form>
</body>
</html>
