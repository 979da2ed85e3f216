<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_CheckCard" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤查询</title>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:Label ID="Cat_Name" runat="server" Text="考勤查询" />
        <a href="main.aspx">返回</a> <a href="checkleave.aspx">请假查询</a>
        <p>
            <input type="radio" id="Radio1" runat="server" name="RadioGroup" value="1" />按月
            <select id="Select2" runat="server"></select>
            <select id="Select1" runat="server"><option value="1">1月</option><option value="2">2月</option><option value="3">3月</option><option value="4">4月</option><option value="5">5月</option><option value="6">6月</option><option value="7">7月</option><option value="8">8月</option><option value="9">9月</option><option value="10">10月</option><option value="11">11月</option><option value="12">12月</option></select>
            <input type="radio" id="Radio2" runat="server" name="RadioGroup" value="2" checked="true" />按日
            <input type="text" id="Text1" runat="server" />
            <input type="button" id="Button1" runat="server" value="查询" onserverclick="Button1_ServerClick1" />
        </p>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundColumn DataField="CName" HeaderText="姓名" />
                <asp:TemplateColumn HeaderText="日期"><ItemTemplate><%# Eval("CheckDate", "{0:d}") %> <%# WeekDayOfCN(Eval("CheckDate")) %></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="上午上班"><ItemTemplate><%# CheckTime(Eval("Uid"), "BeginT", Eval("CheckDate")) %></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="上午下班"><ItemTemplate><%# CheckTime(Eval("Uid"), "EndT", Eval("CheckDate")) %></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="下午上班"><ItemTemplate><%# CheckTime(Eval("Uid"), "BeginT2", Eval("CheckDate")) %></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="下午下班"><ItemTemplate><%# CheckTime(Eval("Uid"), "EndT2", Eval("CheckDate")) %></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="备注"><ItemTemplate><%# GetDes(Eval("Uid"), Eval("CheckDate")) %></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
