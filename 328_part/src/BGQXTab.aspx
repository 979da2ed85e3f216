<%@ Page Language="C#" AutoEventWireup="false" Inherits="BGQXTab" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>保管期限表</title>
    <script type="text/javascript">
        // The add/edit dialog (AddBGQX.aspx, addBGQX.aspx?ID=&BGQX=); a window of its own where a browser has no modal dialogs.
        function fGhzw(url, w, h) {
            if (window.showModalDialog) { window.showModalDialog(url, window, "dialogWidth:" + w + "px;dialogHeight:" + h + "px;status:no"); return; }
            window.open(url, "", "width=" + w + ",height=" + h);
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <h4><asp:Label ID="Label1" runat="server" Text="保管期限表" /></h4>
        <div>
            <asp:Button ID="Button1" runat="server" Text="刷新" />
            <asp:Button ID="Button2" runat="server" Text="添加" />
        </div>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3">
            <PagerStyle Visible="False" />
            <Columns>
                <asp:BoundColumn DataField="ID" HeaderText="编号" />
                <asp:BoundColumn DataField="BGQX" HeaderText="保管期限" />
                <asp:TemplateColumn HeaderText="修改">
                    <ItemTemplate><%# mch(Convert.ToInt32(Eval("ID")), Convert.ToString(Eval("BGQX"))) %></ItemTemplate>
                </asp:TemplateColumn>
                <asp:ButtonColumn CommandName="Delete" Text="删除" HeaderText="删除" />
            </Columns>
        </asp:DataGrid>
        <div>
            第<asp:Label ID="nowno" runat="server" />页 共<asp:Label ID="count" runat="server" />页
            <asp:LinkButton ID="homep" runat="server" Text="首页" />
            <asp:LinkButton ID="upp" runat="server" Text="上一页" />
            <asp:LinkButton ID="nextp" runat="server" Text="下一页" />
            <asp:LinkButton ID="lastp" runat="server" Text="尾页" />
        </div>
    </form>
</body>
</html>
