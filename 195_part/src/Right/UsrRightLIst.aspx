<%@ Page Language="C#" AutoEventWireup="false" Inherits="Right_UsrRightLIst" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户权限列表</title>
    <script type="text/javascript">
        // 选择: 083's user picker, which gives the user's Uid and name.
        function pick() {
            var r = window.showModalDialog("../UserManager/usrList1.aspx", window, "dialogWidth:320px;dialogHeight:420px;status:no");
            if (r && r.Uid) { document.getElementById("HiddenField1").value = r.Uid; document.getElementById("Text1").value = r.CName; }
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <div><%= path %></div>
        账号 <input type="text" id="Text1" runat="server" readonly="readonly" />
        <input type="hidden" id="HiddenField1" runat="server" />
        <input type="button" id="Button2" runat="server" value="选择" onclick="pick();" />
        <asp:Button ID="Button1" runat="server" Text="查询" />
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10" CellPadding="3">
            <PagerStyle Visible="False" />
            <Columns>
                <asp:BoundColumn DataField="CID" HeaderText="编号" />
                <asp:BoundColumn DataField="Subject" HeaderText="目录或文件" />
                <asp:BoundColumn DataField="RightCode" HeaderText="权限" />
                <asp:BoundColumn DataField="Holder" HeaderText="授予" />
            </Columns>
        </asp:DataGrid>
        <div>
            共 <asp:Label ID="count" runat="server" /> 页 第 <asp:Label ID="nowno" runat="server" /> 页
            <asp:LinkButton ID="homep" runat="server" Text="首页" />
            <asp:LinkButton ID="upp" runat="server" Text="上一页" />
            <asp:LinkButton ID="nextp" runat="server" Text="下一页" />
            <asp:LinkButton ID="lastp" runat="server" Text="尾页" />
            <asp:TextBox ID="TBno" runat="server" Columns="3" />
            <asp:LinkButton ID="Go" runat="server" Text="转到" />
        </div>
        <asp:Label ID="Label1" runat="server" />
    </form>
</body>
</html>
