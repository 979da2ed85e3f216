<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_usrlist6" %>
<%@ Register Src="~/Control/UserTree/UserTree.ascx" TagPrefix="uc" TagName="UserTree" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加到组</title>
    <script type="text/javascript">
        // A user (type=author) or group (type=group) clicked joins the group that the dialog is given as its argument (its Uid).
        function fAdd(group, uid, cname) {
            if (!(parseInt(group, 10) > 0)) { alert("没有指定要加入的组"); return; }
            var r = UserManager_usrlist6.AddUser(parseInt(group, 10), parseInt(uid, 10));
            alert(r.error ? r.error.Message : r.value == "ok" ? cname + " 已添加" : r.value);
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <uc:UserTree ID="UserTree1" runat="server" />
        <input type="button" value="关闭" onclick="window.close();" />
    </form>
</body>
</html>
