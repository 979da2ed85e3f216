<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_ViewGroup" %>
<%@ Register Src="WorkTimeInfoImg.ascx" TagPrefix="uc" TagName="WorkTimeInfoImg" %>
<%@ Register Src="infoset.ascx" TagPrefix="uc" TagName="InfoSet" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>分组考勤</title>
</head>
<body>
    <form id="form1" runat="server">
        <div>分组: <asp:Label ID="UserCName" runat="server" /></div>
        <asp:DataList ID="GroupMembers" runat="server" RepeatDirection="Horizontal">
            <ItemTemplate><a href="ViewPerson.aspx?XUID=<%# Eval("Uid") %>"><%# Eval("CName") %></a></ItemTemplate>
        </asp:DataList>
        <uc:InfoSet ID="InfoSet1" runat="server" />
        <div>
            <a href="LeaveInfo.aspx?XUID=<%= HttpUtility.UrlEncode(Request.QueryString["XUID"]) %>&Type=Leave">请假</a>
            <a href="LeaveInfo.aspx?XUID=<%= HttpUtility.UrlEncode(Request.QueryString["XUID"]) %>&Type=Travel">出差</a>
            <a href="LeaveInfo.aspx?XUID=<%= HttpUtility.UrlEncode(Request.QueryString["XUID"]) %>&Type=TimeInfo">工作时段</a>
        </div>
        <uc:WorkTimeInfoImg ID="WorkTimeInfoImg1" runat="server" />
    </form>
</body>
</html>
