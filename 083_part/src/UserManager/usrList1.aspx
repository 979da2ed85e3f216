<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_usrList1" %>
<%@ Register Src="~/Control/UserTree/UserTree.ascx" TagPrefix="uc" TagName="UserTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择用户</title>
    <script type="text/javascript">
        // A user picked (the row's onclick): his Uid, name and mobile number go back to the window that opened the dialog.
        function a(CName, Phone) {
            var row = window.event && window.event.currentTarget;
            window.returnValue = { Uid: row ? row.getAttribute("Uid") : "", CName: CName, Phone: Phone };
            window.close();
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <uc:UserTree ID="UserTree1" runat="server" />
    </form>
</body>
</html>
