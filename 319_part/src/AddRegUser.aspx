<%@ Page Language="C#" AutoEventWireup="false" Inherits="AddRegUser" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新建用户</title>
    <script type="text/javascript">
        function El(id) { return document.getElementById(id); }
        // The organisation picked in the tree (its ID into ZZID, its subject shown).
        function onclicktree(el) {
            El("ZZID").value = el.id;
            var r = AddRegUser.GetSubject(parseInt(el.id, 10));
            El("Org").value = r.error ? "" : r.value;
            return false;
        }
        // The form checked by CheakV; nothing wrong: 确定 (LinkButton1) posts it.
        function CHeakValue() {
            var r = AddRegUser.CheakV(El("ZZID").value, El("UserName").value, El("UserCName").value, El("UserPsw").value, El("UserPsw2").value, El("BDay").value, El("Inforbox").checked);
            if (r.error) { alert(r.error.Message); return; }
            if (r.value != "") { alert(r.value); return; }
            __doPostBack("LinkButton1", "");
        }
    </script>
</head>
<body style="font-size:12px">
    <form id="Form1" runat="server">
        <asp:Label ID="Head_Text" runat="server" Text="新建用户" Font-Bold="true" />
        <table>
            <tr><td>用户类型</td><td><input type="radio" id="NoinforBox" name="UserType" value="0" runat="server" />无信息箱 <input type="radio" id="Inforbox" name="UserType" value="1" runat="server" checked />有信息箱</td></tr>
            <tr><td>所属组织</td><td><input type="text" id="Org" runat="server" readonly /><input type="hidden" id="ZZID" runat="server" />
                <div style="height:160px;overflow:auto;border:1px solid #999"><uc:MisTreeView ID="MisTreeView1" runat="server" /></div></td></tr>
            <tr><td>登录名</td><td><input type="text" id="UserName" runat="server" /></td></tr>
            <tr><td>中文名</td><td><input type="text" id="UserCName" runat="server" /></td></tr>
            <tr><td>密码</td><td><input type="password" id="UserPsw" runat="server" /></td></tr>
            <tr><td>确认密码</td><td><input type="password" id="UserPsw2" runat="server" /></td></tr>
            <tr><td>超级用户</td><td><input type="checkbox" id="SupperS" runat="server" /> 密级 <select id="MJ" runat="server"></select></td></tr>
            <tr><td>空间大小</td><td><select id="Size" runat="server"><option value="100">100M</option><option value="500">500M</option><option value="1000">1000M</option></select></td></tr>
            <tr><td>性别</td><td><select id="Sex" runat="server"><option value="男">男</option><option value="女">女</option></select></td></tr>
            <tr><td>生日</td><td><input type="text" id="BDay" runat="server" /></td></tr>
            <tr><td>手机</td><td><input type="text" id="YDDH" runat="server" /></td></tr>
            <tr><td>电子邮件</td><td><input type="text" id="EMail" runat="server" /></td></tr>
            <tr><td>身份证号</td><td><input type="text" id="SFZH" runat="server" /></td></tr>
            <tr><td>办公电话</td><td><input type="text" id="BGDH" runat="server" /></td></tr>
            <tr><td>责任者</td><td><select id="ZRZ" runat="server"></select></td></tr>
            <tr><td>工作单位</td><td><input type="text" id="GZDW" runat="server" /></td></tr>
            <tr><td>单位地址</td><td><input type="text" id="DWDZ" runat="server" /></td></tr>
            <tr><td>单位邮编</td><td><input type="text" id="DWYB" runat="server" /></td></tr>
            <tr><td>所在部门</td><td><input type="text" id="SZBM" runat="server" /></td></tr>
            <tr><td>担任职务</td><td><input type="text" id="DRZW" runat="server" /></td></tr>
            <tr><td>考勤号</td><td><input type="text" id="WorkId" runat="server" /></td></tr>
            <tr><td>家庭电话</td><td><input type="text" id="JTDH" runat="server" /></td></tr>
            <tr><td>家庭地址</td><td><input type="text" id="JTDZ" runat="server" /></td></tr>
            <tr><td>家庭邮编</td><td><input type="text" id="JTYB" runat="server" /></td></tr>
            <tr><td>说明</td><td><textarea id="Des" runat="server"></textarea></td></tr>
        </table>
        <input type="button" id="Submit" runat="server" value="确定" />
        <asp:LinkButton ID="LinkButton1" runat="server" style="display:none" />
        <input type="button" value="取消" onclick="window.close();" />
    </form>
</body>
</html>
