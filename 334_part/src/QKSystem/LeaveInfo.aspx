<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_LeaveInfo" %>
<%@ Register Src="UserInfoControl.ascx" TagPrefix="uc" TagName="UserInfoControl" %>
<%@ Register Src="WorkTimeInfoImg.ascx" TagPrefix="uc" TagName="WorkTimeInfoImg" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤记录</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:UserInfoControl ID="UserInfoControl1" runat="server" />
        <uc:WorkTimeInfoImg ID="WorkTimeInfoImg1" runat="server" />
        <asp:LinkButton ID="LinkButton1" runat="server" /> <asp:Label ID="MonLabel" runat="server" /> <asp:LinkButton ID="LinkButton2" runat="server" />
        <asp:LinkButton ID="LinkButton3" runat="server" /> <input id="DateInput" type="text" runat="server" />
        <asp:HyperLink ID="HyperLink1" runat="server" Text="添加请假" />
        <asp:HyperLink ID="HyperLink2" runat="server" Text="添加工作时段" />
        <asp:HyperLink ID="HyperLink3" runat="server" Text="添加出差" />
        <asp:DataList ID="DataList1" runat="server">
            <ItemTemplate>
                <%# Eval("WName") %> [<%# Eval("JiaName") %>] <%# CTime(Eval("StartTime").ToString()) %> ~ <%# CTime(Eval("EndTime").ToString()) %>
                <%# Eval("WHour") %>小时 <%# GetEditLink(Convert.ToInt64(Eval("Id"))) %> <%# GetDellLink(Convert.ToInt64(Eval("Id"))) %>
            </ItemTemplate>
        </asp:DataList>
        <asp:DataList ID="DataList2" runat="server">
            <ItemTemplate>
                <%# Convert.ToDateTime(Eval("WorkDate")).ToShortDateString() %> <%# Eval("WName") %> <%# WorkTime(Convert.ToInt64(Eval("Id"))) %>
                <%# GetTimeEditLink(Convert.ToInt64(Eval("Id"))) %> <%# GetTimeDellLink(Convert.ToInt64(Eval("Id"))) %>
            </ItemTemplate>
        </asp:DataList>
        <asp:DataList ID="DataList3" runat="server">
            <ItemTemplate>
                <%# Eval("Subject") %> <%# CTime(Eval("StartTime").ToString()) %> ~ <%# CTime(Eval("EndTime").ToString()) %>
                <%# GetTravelEditLink(Convert.ToInt64(Eval("Id"))) %> <%# GetTravelDellLink(Convert.ToInt64(Eval("Id"))) %>
            </ItemTemplate>
        </asp:DataList>
        <input id="Button1" type="button" value=" 返 回 " runat="server" />
    </form>
</body>
</html>
