<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_CategoryRightList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>权限列表</title>
</head>
<body style="font-size:12px">
    <form id="Form1" runat="server">
        <div>位置: <%= Server.HtmlEncode(path ?? "") %></div>
        <div>题名: <%= Server.HtmlEncode(subj ?? "") %> 文号: <%= Server.HtmlEncode(fileno ?? "") %> 日期: <%= filedate == DateTime.MinValue ? "" : filedate.ToShortDateString() %></div>
        <asp:DataGrid ID="DataGrid1" runat="server" AllowPaging="True" PageSize="10" AutoGenerateColumns="False" Width="100%">
            <PagerStyle Visible="False" />
            <Columns>
                <asp:BoundColumn DataField="CName" HeaderText="用户" />
                <asp:BoundColumn DataField="Name" HeaderText="账号" />
                <asp:BoundColumn DataField="RightCode" HeaderText="权限" />
                <asp:BoundColumn DataField="MjName" HeaderText="密级" />
            </Columns>
        </asp:DataGrid>
        <asp:LinkButton ID="homep" runat="server" Text="首页" /> <asp:LinkButton ID="upp" runat="server" Text="上一页" />
        <asp:LinkButton ID="nextp" runat="server" Text="下一页" /> <asp:LinkButton ID="lastp" runat="server" Text="末页" />
        <% pageno(); %>第<asp:Label ID="nowno" runat="server" />页 共<asp:Label ID="count" runat="server" />页
        <asp:Label ID="Label1" runat="server" />
    </form>
</body>
</html>
