<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_GLXi" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>关联文件</title>
    <script type="text/javascript">
        // A file's link calls dialogArguments.openfile; in a card's frame, not a dialog, 257's window shows it.
        var dialogArguments = window.dialogArguments || { openfile: function (sv, db, id, suffix, win) {
            window.open("../File/openFile.aspx?sv=" + encodeURIComponent(sv) + "&db=" + encodeURIComponent(db) + "&cid=" + encodeURIComponent(id));
        } };
    </script>
</head>
<body style="margin: 0">
    <form id="Form1" runat="server">
        <asp:Table ID="TabGL" runat="server" Width="100%" />
    </form>
</body>
</html>
