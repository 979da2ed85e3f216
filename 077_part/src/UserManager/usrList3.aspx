<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_usrList3" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>通讯录</title>
    <script type="text/javascript">
        // 确定: the values (the entries' FLH, or the query's ColName) of the names chosen go back to the opener, comma-separated.
        function ok() {
            var list = document.getElementById("Mul_SelSrc"), values = [];
            for (var i = 0; i < list.options.length; i++) if (list.options[i].selected) values.push(list.options[i].value);
            window.returnValue = values.join(",");
            window.close();
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="text" id="Text1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="查找" /><br />
        <select id="Mul_SelSrc" runat="server" multiple="true" size="15" style="width:260px"></select><br />
        <input type="button" value="确定" onclick="ok();" />
        <input type="button" value="取消" onclick="window.close();" />
    </form>
</body>
</html>
