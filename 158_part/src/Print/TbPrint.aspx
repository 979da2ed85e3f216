<%@ Page Language="C#" AutoEventWireup="false" Inherits="Print_TbPrint" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>打印</title>
    <base target="_self" />
    <script type="text/javascript">
        // A template's row picks it (its IDx); 打印 gives the dialog's opener the choice: server, database, user, entry,
        // template, 1 the list (Rb1) or 2 the table (Rb2), and whether the current page only (nowCheck).
        function selclick(idx) { document.getElementById("InIDx").value = idx; document.getElementById("ButSubmit").disabled = false; }
        function SubPrint(sv, db, uid, pid) {
            window.returnValue = [sv, db, uid, pid, document.getElementById("InIDx").value, document.getElementById("Rb1").checked ? 1 : 2, document.getElementById("nowCheck").checked].join(",");
            window.close();
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:DataGrid ID="dgFlist" runat="server" AutoGenerateColumns="false" ShowHeader="false" />
        <asp:RadioButton ID="Rb1" runat="server" GroupName="Rb" Text="打印列表" Checked="true" />
        <asp:RadioButton ID="Rb2" runat="server" GroupName="Rb" Text="打印表格" />
        <asp:CheckBox ID="nowCheck" runat="server" Text="只打印当前页" />
        <input type="button" id="ButSubmit" runat="server" value="打印" disabled="disabled" />
        <input type="hidden" id="InIDx" runat="server" />
    </form>
</body>
</html>
