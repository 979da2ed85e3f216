<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_DateInfo_Edit" %>
<%@ Register Src="~/QKSystem/UserInfoControl.ascx" TagPrefix="uc" TagName="UserInfoControl" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤记录修改</title>
    <script type="text/javascript">
        // The dialogs (EditTime, EditHour, OutInfo) post this form again when they are done.
        function fGhzw(url, w, h) {
            showModalDialog(url, window, "dialogWidth:" + w + "px;dialogHeight:" + h + "px");
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <uc:UserInfoControl ID="UserInfoControl1" runat="server" />
        <div>
            <asp:LinkButton ID="LinkButton1" runat="server" Text="前一天" />
            <input type="text" id="DateInput" runat="server" readonly="readonly" size="12" />
            <asp:LinkButton ID="LinkButton2" runat="server" Text="后一天" />
            <asp:LinkButton ID="LinkButton3" runat="server" Text="今天" />
        </div>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" Width="100%">
            <Columns>
                <asp:BoundColumn DataField="TimeName" HeaderText="时段" />
                <asp:TemplateColumn HeaderText="上班">
                    <ItemTemplate><%# Eval("CheckIn") %>
                        <a href="#" onclick="fGhzw('EditTime.aspx?Id=<%# Eval("Id") %>&XUID=<%# Request.QueryString["XUID"] %>&Date=<%# DateInput.Value %>&Time=<%# Eval("TimeName") %>1',320,280);return false;">修改</a>
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="下班">
                    <ItemTemplate><%# Eval("CheckOut") %>
                        <a href="#" onclick="fGhzw('EditTime.aspx?Id=<%# Eval("Id") %>&XUID=<%# Request.QueryString["XUID"] %>&Date=<%# DateInput.Value %>&Time=<%# Eval("TimeName") %>2',320,280);return false;">修改</a>
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:BoundColumn DataField="Des" HeaderText="状态" />
            </Columns>
        </asp:DataGrid>
        <div><asp:Label ID="Hour" runat="server" /></div>
        <div>
            <input type="button" id="Button3" runat="server" value="修改工时" />
            <input type="button" id="Button4" runat="server" value="外出登记" />
            <input type="button" id="Button1" runat="server" value="返回" />
        </div>
        <div><asp:Label ID="Des" runat="server" /></div>
    </form>
</body>
</html>
