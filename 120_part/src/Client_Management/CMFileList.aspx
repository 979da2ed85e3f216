<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMFileList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>客户文件</title>
    <script type="text/javascript">
        var currentcolor;
        function ShSearch() { document.getElementById("Title").innerHTML = "检索结果"; }
        function openDlg(url) {
            if (window.showModalDialog) { window.showModalDialog(url); location.reload(); } else window.open(url);
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <span id="Title">客户文件</span>
        <% if (CanWrit) { string c = Request.QueryString["CID"]; %>
        <a href="#" onclick="openDlg('CMAddFile.aspx?ID=<%= c %>');return false;">添加文件</a>
        <a href="#" onclick="openDlg('CMADDTelFile.aspx?ID=<%= c %>&PID=<%= c %>');return false;">电话记录</a>
        <a href="#" onclick="openDlg('CMEditCmCat.aspx?CID=<%= c %>');return false;">修改客户</a>
        <% } %>
        <a href="#" onclick="window.open('CMTelLog.aspx?CID=<%= Request.QueryString["CID"] %>');return false;">客户信息</a>
        <asp:LinkButton ID="Go" runat="server">刷新</asp:LinkButton>
        <asp:DataGrid ID="Datagrid1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundColumn DataField="HtmlSubject" HeaderText="标题" />
                <asp:BoundColumn DataField="HtmlDate" HeaderText="日期" />
                <asp:BoundColumn DataField="ID" HeaderText="编号" />
                <asp:TemplateColumn HeaderText="发送" />
                <asp:TemplateColumn HeaderText="属性" />
                <asp:ButtonColumn Text="删除" CommandName="Delete" HeaderText="删除" />
            </Columns>
        </asp:DataGrid>
        <asp:Label ID="Java" runat="server" />
    </form>
</body>
</html>
