<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_Main" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤</title>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:Label ID="Cat_Name" runat="server" Text="考勤" />
        <input type="hidden" id="Time" runat="server" />
        <table>
            <tr>
                <td valign="top"><asp:Calendar ID="Calendar1" runat="server" /></td>
                <td valign="top">
                    <asp:LinkButton ID="LinkButtonIN" runat="server" Text="上班打卡" OnClick="LinkButtonIN_Click" />
                    <asp:LinkButton ID="LinkButtonOUT" runat="server" Text="下班打卡" OnClick="LinkButtonOUT_Click" />
                    <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="checkcard.aspx" Text="考勤查询" />
                    <asp:HyperLink ID="HyperLink2" runat="server" NavigateUrl="setcard.aspx" Text="用户设置" />
                    <asp:DataList ID="DataList1" runat="server">
                        <ItemTemplate>
                            <%# CName(Eval("Uid")) %> <%# CDate(Eval("CheckDate")) %><br />
                            上午上班 <%# CTime(Eval("BCheckTime")) %> <%# CheckTime(Eval("BCheckTime"), "BeginT") %><br />
                            上午下班 <%# CTime(Eval("ECheckTime")) %> <%# CheckTime(Eval("ECheckTime"), "EndT") %><br />
                            下午上班 <%# CTime(Eval("BCheckTime2")) %> <%# CheckTime(Eval("BCheckTime2"), "BeginT2") %><br />
                            下午下班 <%# CTime(Eval("ECheckTime2")) %> <%# CheckTime(Eval("ECheckTime2"), "EndT2") %>
                        </ItemTemplate>
                    </asp:DataList>
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
