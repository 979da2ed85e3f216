<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_TimeInfo_Info" %>
<%@ Register Src="UserInfoControl.ascx" TagPrefix="uc" TagName="UserInfoControl" %>
<%@ Register Src="WorkTimeInfoImg.ascx" TagPrefix="uc" TagName="WorkTimeInfoImg" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>工作时间安排</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:UserInfoControl ID="UserInfoControl1" runat="server" />
        <uc:WorkTimeInfoImg ID="WorkTimeInfoImg1" runat="server" />
        <asp:LinkButton ID="LinkButton1" runat="server" /> <asp:Label ID="MonLabel" runat="server" /> <asp:LinkButton ID="LinkButton2" runat="server" />
        <asp:LinkButton ID="LinkButton3" runat="server" /> <input id="DateInput" type="text" runat="server" />
        <asp:HyperLink ID="HyperLink2" runat="server" Text="添加工作安排" />
        <asp:HyperLink ID="HyperLink5" runat="server" Text="全体员工" />
        <asp:DataList ID="DataList2" runat="server">
            <ItemTemplate>
                <%# Eval("WName") %> [<%# Eval("JiaName") %>] <%# DateString(Convert.ToDateTime(Eval("StartDate"))) %> ~ <%# DateString(Convert.ToDateTime(Eval("EndDate"))) %>
                <%# GetTimeEditLink(Convert.ToInt64(Eval("Id"))) %> <%# GetTimeDellLink(Convert.ToInt64(Eval("Id"))) %>
            </ItemTemplate>
        </asp:DataList>
        <input id="Button1" type="button" value=" 返 回 " runat="server" />
    </form>
</body>
</html>
