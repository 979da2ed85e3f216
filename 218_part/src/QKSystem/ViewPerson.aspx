<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_ViewPerson" %>
<%@ Register Src="WorkTimeInfoImg.ascx" TagPrefix="uc" TagName="WorkTimeInfoImg" %>
<%@ Register Src="infoset.ascx" TagPrefix="uc" TagName="InfoSet" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>个人考勤</title>
</head>
<body>
    <form id="FrmAddUser" runat="server">
        <table cellpadding="4">
            <tr>
                <td>姓名: <asp:Label ID="UserCName" runat="server" /></td>
                <td>部门: <asp:Label ID="SZBM" runat="server" /></td>
                <td>职务: <asp:Label ID="DRZW" runat="server" /></td>
                <td>工号: <asp:Label ID="WorkId" runat="server" /></td>
                <td>MAC: <asp:Label ID="Mac" runat="server" /></td>
            </tr>
        </table>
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
