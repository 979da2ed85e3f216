<%@ Page Language="C#" AutoEventWireup="false" Inherits="SMS_UserList" %>
<%@ Register Src="~/Control/UserTree/CatUserTree.ascx" TagPrefix="uc" TagName="CatUserTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择短信接收人</title>
    <script type="text/javascript">
        // The ticked entries' and categories' numbers (Ajax GetMber) go back to the opener as returnValue.
        function OK() {
            var nums = [], boxes = document.getElementsByTagName("input");
            for (var i = 0; i < boxes.length; i++) if (boxes[i].type == "checkbox" && boxes[i].checked) {
                var m = SMS_UserList.GetMber(parseInt(boxes[i].value)).value || [];
                for (var j = 0; j < m.length; j++) if (nums.indexOf(m[j]) < 0) nums.push(m[j]);
            }
            window.returnValue = nums.join(","); window.close();
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <uc:CatUserTree ID="CatUserTree1" runat="server" />
        <input type="button" value="确定" onclick="OK()" />
    </form>
</body>
</html>
