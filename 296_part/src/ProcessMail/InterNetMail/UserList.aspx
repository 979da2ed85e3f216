<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_InterNetMail_UserList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>联系人</title>
    <script type="text/javascript">
        // A contact clicked: his address (the row's Phone, the EMail地址 field) goes into the opener's 收件人.
        function AddUser(tr) {
            var a = tr.getAttribute("Phone"), to = opener.document.getElementById("Mailto");
            if (a && (',' + to.value + ',').indexOf(',' + a + ',') < 0) to.value += (to.value ? "," : "") + a;
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="UserList" runat="server" />
    </form>
</body>
</html>
