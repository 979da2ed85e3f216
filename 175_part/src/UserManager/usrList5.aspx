<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_usrList5" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>通讯录</title>
    <script type="text/javascript">
        // 确定: the numbers (FLH) of the entries ticked go back to the opener, comma-separated.
        function ok() {
            var boxes = document.getElementsByName("ckb"), values = [];
            for (var i = 0; i < boxes.length; i++) if (boxes[i].checked && boxes[i].value != "") values.push(boxes[i].value);
            window.returnValue = values.join(",");
            window.close();
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="text" id="Text1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="查找" />
        <asp:DataList ID="DataList1" runat="server" RepeatColumns="2" Width="100%">
            <ItemTemplate><input type="checkbox" name="ckb" value="<%# Eval("FLH") %>" /><%# Eval("Subject") %><%# TrimNullEmpty(Eval("Author")) %></ItemTemplate>
        </asp:DataList>
        <input type="button" value="确定" onclick="ok();" />
        <input type="button" value="取消" onclick="window.close();" />
    </form>
</body>
</html>
