<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_UserInfo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>考勤设置</title>
</head>
<body>
    <form id="form1" runat="server">
        <table cellpadding="3">
            <tr><td>姓名</td><td><asp:Label ID="Name" runat="server" /></td></tr>
            <tr><td>部门</td><td><asp:Label ID="SZBM" runat="server" /></td></tr>
            <tr><td>MAC</td><td><asp:TextBox ID="Mac" runat="server" /></td></tr>
            <tr><td>工号</td><td><asp:TextBox ID="WorkId" runat="server" /></td></tr>
            <tr><td>工时</td><td><asp:DropDownList ID="workType" runat="server">
                <asp:ListItem Value="1" Text="弹性工时" />
                <asp:ListItem Value="0" Text="标准工时" />
            </asp:DropDownList></td></tr>
            <tr><td>入职时间</td><td><asp:TextBox ID="TextBox1" runat="server" /></td></tr>
            <tr><td>年假(天)</td><td><asp:TextBox ID="TextBox2" runat="server" /></td></tr>
            <tr id="AdminTr" runat="server"><td>考勤管理</td><td>
                <input type="radio" id="Radio1" runat="server" name="UserType" value="0" />无
                <input type="radio" id="Radio2" runat="server" name="UserType" value="1" />所有组
                <input type="radio" id="Radio3" runat="server" name="UserType" value="2" />一个组
            </td></tr>
            <tr id="GPTr" runat="server"><td>管理的组</td><td>
                <input type="text" id="GName" runat="server" />
                <a id="GPLink" runat="server" href="#" onclick="document.getElementById('GName').select();return false;">输入组名</a>
            </td></tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="保存" />
    </form>
</body>
</html>
