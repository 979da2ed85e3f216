<%@ Page Language="C#" AutoEventWireup="false" Inherits="BankCard_CardMessage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>银行卡列表</title>
    <script type="text/javascript">
        var currentcolor;
        function ChickTd(row, id) { if (parent.OpenCard) parent.OpenCard(id); }
        function ChickFirst() { var t = document.getElementById("DataGrid1"); if (t && t.rows.length > 1) t.rows[1].onclick(); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="hidden" id="SeachKey" runat="server" />
        <asp:LinkButton ID="Seach" runat="server" style="display:none" />
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundColumn DataField="ID" HeaderText="编号" />
                <asp:BoundColumn DataField="Author" HeaderText="作者" />
                <asp:BoundColumn DataField="Subject" HeaderText="标题" />
                <asp:BoundColumn DataField="Tag" HeaderText="主题词" />
                <asp:BoundColumn DataField="PID" HeaderText="目录" />
            </Columns>
        </asp:DataGrid>
        <asp:Label ID="java" runat="server" />
    </form>
</body>
</html>
