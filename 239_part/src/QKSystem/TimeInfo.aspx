<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_TimeInfo" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>工作时段</title>
</head>
<body>
    <form id="form1" runat="server">
        <fieldset>
            <legend>工作时段添加/修改</legend>
            名称: <input id="WName" type="text" runat="server" /><br />
            日期: <input id="WorkDate" type="text" runat="server" /><br />
            上班计分: <asp:TextBox ID="StartY" runat="server" Width="30px" /> 下班计分: <asp:TextBox ID="EndY" runat="server" Width="30px" /><br />
            <input id="XC11" type="checkbox" runat="server" /> <input id="XT11a" type="text" runat="server" /> - <input id="XT11b" type="text" runat="server" /><br />
            <input id="XC12" type="checkbox" runat="server" /> <input id="XT12a" type="text" runat="server" /> - <input id="XT12b" type="text" runat="server" /><br />
            <input id="XC13" type="checkbox" runat="server" /> <input id="XT13a" type="text" runat="server" /> - <input id="XT13b" type="text" runat="server" /><br />
            <input id="XC14" type="checkbox" runat="server" /> <input id="XT14a" type="text" runat="server" /> - <input id="XT14b" type="text" runat="server" /><br />
        </fieldset>
        <input id="Button1" type="button" value=" 确 定 " runat="server" />
        <input id="Button2" type="button" value=" 取 消 " runat="server" />
    </form>
</body>
</html>
