<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_Month" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤汇总表</title>
</head>
<body>
    <form id="form1" runat="server">
        <select id="Select1" runat="server"></select>
        <input id="StartTime" type="text" runat="server" /> 至 <input id="EndTime" type="text" runat="server" />
        <asp:CheckBox ID="Sj" runat="server" Text="考勤事件" />
        <asp:Button ID="Button1" runat="server" Text="统计" />
        <h3><asp:Label ID="Title" runat="server" /></h3>
        <asp:Label ID="DateLabel" runat="server" />
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" BorderWidth="1">
            <Columns>
                <asp:BoundField DataField="SZBM" HtmlEncode="false" />
                <asp:BoundField DataField="CName" HtmlEncode="false" />
                <asp:BoundField DataField="RuZhiShiJian" HtmlEncode="false" />
                <asp:BoundField DataField="GongLing" HtmlEncode="false" />
                <asp:BoundField DataField="Bx1h" HtmlEncode="false" />
                <asp:BoundField DataField="Nj1t" HtmlEncode="false" />
                <asp:BoundField DataField="WorkerDay" HtmlEncode="false" />
                <asp:BoundField DataField="Bx2h" HtmlEncode="false" />
                <asp:BoundField DataField="Nj2t" HtmlEncode="false" />
                <asp:BoundField DataField="KaoQinShiJian" HtmlEncode="false" />
                <asp:BoundField DataField="BeiZhu" HtmlEncode="false" />
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
