<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_ChMeg" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>修改个人资料</title>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="hidden" id="CID" runat="server" />
        <table align="center" cellpadding="3">
            <tr><td>姓名</td><td><input type="text" id="UCName" runat="server" /></td>
                <td>性别</td><td><select id="Select2" runat="server"><option value="男">男</option><option value="女">女</option></select></td></tr>
            <tr><td>出生日期</td><td colspan="3"><input type="text" id="BDay" runat="server" />
                <asp:CompareValidator ID="CheckDate" runat="server" ControlToValidate="BDay" Operator="DataTypeCheck" Type="Date" ErrorMessage="日期格式错误" Display="Dynamic" /></td></tr>
            <tr><td>移动电话</td><td><input type="text" id="YDDH" runat="server" /></td><td>Email</td><td><input type="text" id="Email" runat="server" /></td></tr>
            <tr><td>办公电话</td><td><input type="text" id="BGDH" runat="server" /></td><td>家庭电话</td><td><input type="text" id="JTDH" runat="server" /></td></tr>
            <tr><td>工作单位</td><td><input type="text" id="GZDW" runat="server" /></td><td>所在部门</td><td><input type="text" id="SZBM" runat="server" /></td></tr>
            <tr><td>单位地址</td><td><input type="text" id="DWDZ" runat="server" /></td><td>单位邮编</td><td><input type="text" id="DWYB" runat="server" /></td></tr>
            <tr><td>担任职务</td><td><input type="text" id="DRZW" runat="server" /></td><td>考勤工号</td><td><input type="text" id="WorkId" runat="server" /></td></tr>
            <tr><td>家庭地址</td><td><input type="text" id="JTDZ" runat="server" /></td><td>家庭邮编</td><td><input type="text" id="JTYB" runat="server" /></td></tr>
            <tr><td>说明</td><td colspan="3"><textarea id="Discription" runat="server" rows="3" cols="50"></textarea></td></tr>
            <tr><td colspan="4" align="center"><asp:Button ID="Button1" runat="server" Text="保存" /> <input type="button" value="关闭" onclick="window.close();" /></td></tr>
        </table>
    </form>
</body>
</html>
