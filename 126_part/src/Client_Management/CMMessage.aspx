<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMMessage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>客户列表</title>
    <script type="text/javascript">
        var currentcolor;
        function ChickTd(row, id) {
            if (parent.ShowFiles) parent.ShowFiles(id);
        }
        function openDlg(url) {
            if (window.showModalDialog) { window.showModalDialog(url); location.reload(); } else window.open(url);
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <% if (CanWrit == "True") { %>
        <a href="#" onclick="openDlg('CMAddCmCat.aspx?CID=<%= Request.QueryString["CID"] %>');return false;">添加客户</a>
        <a href="#" onclick="openDlg('CMAddCat.aspx?CID=<%= Request.QueryString["CID"] %>');return false;">添加分类</a>
        <% } %>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundColumn DataField="ID" HeaderText="编号" />
                <asp:BoundColumn DataField="Subject" HeaderText="客户名称" />
                <asp:BoundColumn DataField="Author" HeaderText="联系人" />
                <asp:BoundColumn DataField="ZTC" HeaderText="电话" />
                <asp:BoundColumn DataField="GeogID" HeaderText="地址" />
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
