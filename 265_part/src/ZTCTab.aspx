<%@ Page Language="C#" AutoEventWireup="false" Inherits="ZTCTab" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>主题词表</title>
    <script type="text/javascript">
        // addZTC.aspx (133) as a dialog: a new term (添加) or a term's 修改; 刷新 reads the list again.
        function fGhzw(url, w, h) {
            window.showModalDialog(url, window, "dialogWidth:" + w + "px;dialogHeight:" + h + "px;status:no");
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <h4><asp:Label ID="Label1" runat="server" Text="主题词表" /></h4>
        <div>
            <input type="text" id="FindText" runat="server" />
            <input type="button" id="Find" runat="server" value="查询" />
            <asp:Button ID="Button1" runat="server" Text="刷新" />
            <asp:Button ID="Button2" runat="server" Text="添加" />
        </div>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3">
            <PagerStyle Visible="False" />
            <Columns>
                <asp:BoundColumn DataField="ZTCID" HeaderText="编号" />
                <asp:BoundColumn DataField="ZTC" HeaderText="主题词" />
                <asp:BoundColumn DataField="Gfc" HeaderText="范围词" />
                <asp:BoundColumn DataField="FLH" HeaderText="分类号" />
                <asp:BoundColumn DataField="Description" HeaderText="说明" />
                <asp:TemplateColumn HeaderText="修改">
                    <ItemTemplate><%# mch(Convert.ToString(Eval("ZTCID"))) %></ItemTemplate>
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
