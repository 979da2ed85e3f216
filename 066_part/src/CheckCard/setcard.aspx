<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_SetCard" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户设置</title>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:Label ID="Cat_Name" runat="server" Text="用户设置" /> <a href="main.aspx">返回</a>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false"
            OnEditCommand="DataGrid1_EditCommand" OnCancelCommand="DataGrid1_CancelCommand"
            OnUpdateCommand="DataGrid1_UpdateCommand" OnDeleteCommand="DataGrid1_DeleteCommand">
            <Columns>
                <asp:BoundColumn DataField="Uid" HeaderText="用户名" ReadOnly="true" />
                <asp:BoundColumn DataField="CName" HeaderText="姓名" ReadOnly="true" />
                <asp:BoundColumn DataField="Mac" HeaderText="网卡地址" />
                <asp:TemplateColumn HeaderText="管理员">
                    <ItemTemplate><asp:CheckBox ID="IsAdmin" runat="server" Enabled="false" Checked='<%# Eval("IsAdmin") %>' /></ItemTemplate>
                    <EditItemTemplate><asp:CheckBox ID="IsAdmin" runat="server" Checked='<%# Eval("IsAdmin") %>' /></EditItemTemplate>
                </asp:TemplateColumn>
                <asp:EditCommandColumn EditText="编辑" UpdateText="更新" CancelText="取消" />
                <asp:ButtonColumn CommandName="Delete" Text="删除" />
                <asp:BoundColumn DataField="Did" HeaderText="编号" />
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
