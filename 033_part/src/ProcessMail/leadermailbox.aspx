<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_leaderMailBox" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>领导信箱</title>
</head>
<body style="font-size: 12px">
    <form id="Form1" runat="server">
        <asp:DataList ID="DataList1" runat="server" RepeatDirection="Horizontal">
            <ItemTemplate>
                <span <%# BackGroundStyle(Eval("RegName")) %>><a style="<%# fontStyle(Eval("RegName")) %>"
                    href="leadermailbox.aspx?sv=<%# HttpUtility.UrlEncode(svn) %>&db=<%# HttpUtility.UrlEncode(dbn) %>&leader=<%# HttpUtility.UrlEncode((string)Eval("RegName")) %>&DispType=<%# DispType %>"><%# Eval("CName") %></a></span>
            </ItemTemplate>
        </asp:DataList>
        <table id="Table1" runat="server">
            <tr>
                <td>从 <input type="text" name="startDate" value="<%= startDate %>" /> 到 <input type="text" name="endDate" value="<%= endDate %>" /></td>
                <td>共<%= totalRecord %>封 <%= currentPage %>/<%= totalPage %>页
                    <asp:LinkButton ID="LinkButton1" runat="server" Text="首页" /> <asp:LinkButton ID="LinkButton2" runat="server" Text="上一页" />
                    <asp:LinkButton ID="LinkButton3" runat="server" Text="下一页" /> <asp:LinkButton ID="LinkButton4" runat="server" Text="末页" />
                    <input type="text" id="txtPage" runat="server" size="3" /><input type="image" id="goPage" runat="server" alt="转到" src="images/go.gif" /></td>
            </tr>
        </table>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" PagerStyle-Visible="false">
            <Columns>
                <asp:TemplateColumn HeaderText="标题"><ItemTemplate><%# Subject(Convert.ToInt32(Eval("ID")), Convert.ToString(Eval("Subject"))) %></ItemTemplate></asp:TemplateColumn>
                <asp:BoundColumn DataField="FileNO" HeaderText="文号" />
                <asp:BoundColumn DataField="Tag" HeaderText="标记" />
                <asp:BoundColumn DataField="FileDate" HeaderText="日期" DataFormatString="{0:yyyy-MM-dd}" />
            </Columns>
        </asp:DataGrid>
        <asp:DataGrid ID="DataGrid2" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowCustomPaging="true" PagerStyle-Visible="false" ShowHeader="false">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><%# Subject(Convert.ToInt32(Eval("ID")), Convert.ToString(Eval("Subject"))) %> <%# Eval("FileDate", "{0:yyyy-MM-dd}") %></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
