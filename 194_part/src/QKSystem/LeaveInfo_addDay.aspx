<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_LeaveInfo_addDay" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>请假记录</title>
</head>
<body>
    <form id="form1" runat="server">
        <fieldset>
            <legend>请假添加/修改</legend>
            成员名称: <input id="UserName" type="text" readonly="readonly" runat="server" /><br />
            事由: <input id="WName" type="text" runat="server" /><br />
            类别: <select id="Select1" runat="server"></select><br />
            开始: <input id="StartDate" type="text" runat="server" /> <input id="StartTime" type="text" value="8:00" runat="server" /><br />
            结束: <input id="EndDate" type="text" runat="server" /> <input id="EndTime" type="text" value="17:00" runat="server" />
            <asp:LinkButton ID="LinkButton1" runat="server" Text="按时间段设置" />
        </fieldset>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False">
            <Columns>
                <asp:BoundColumn DataField="WorkDate" HeaderText="日期" />
                <asp:BoundColumn DataField="Week" HeaderText="星期" />
                <asp:BoundColumn DataField="WorkTime" HeaderText="时间" />
                <asp:TemplateColumn HeaderText="时数">
                    <ItemTemplate>
                        <input id="WorkHour" type="text" runat="server" />
                        <input id="STime" type="hidden" runat="server" />
                        <input id="ETime" type="hidden" runat="server" />
                    </ItemTemplate>
                </asp:TemplateColumn>
            </Columns>
        </asp:DataGrid>
        <input id="Button1" type="button" value=" 确 定 " runat="server" />
        <input id="Button2" type="button" value=" 取 消 " runat="server" />
    </form>
</body>
</html>
