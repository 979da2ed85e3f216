<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_usrList4" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择用户</title>
    <script type="text/javascript">
        // 确定: the mobile numbers of the users and groups ticked (the boxes Mpckb; a group's are its members'),
        // comma-separated, go back to the window that opened the dialog.
        function ok() {
            var boxes = document.getElementsByName("Mpckb"), numbers = [];
            for (var i = 0; i < boxes.length; i++) if (boxes[i].checked && boxes[i].value != "") numbers.push(boxes[i].value);
            window.returnValue = numbers.join(",");
            window.close();
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="text" id="Text1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="查找" />
        <asp:DataList ID="DataList1" runat="server" RepeatColumns="2" Width="100%">
            <ItemTemplate><%# Eval("PInfo") %></ItemTemplate>
        </asp:DataList>
        <input type="button" value="确定" onclick="ok();" />
        <input type="button" value="取消" onclick="window.close();" />
    </form>
</body>
</html>
