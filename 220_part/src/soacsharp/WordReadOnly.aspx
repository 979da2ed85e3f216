<%@ Page Language="C#" AutoEventWireup="false" Inherits="soacsharp_WordReadOnly" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>只读打开邮件附件</title>
    <script type="text/javascript">
        // The document control (SOAOffice) is a browser ActiveX that no browser here has: its settings come in the
        // hidden field SOAOfficeCtrl, and the page says the control could not be loaded.
        window.onload = function () {
            if (!document.getElementsByName("SOAOfficeCtrl").length) return;
            document.getElementById("Msg").innerHTML = "加载控件失败!";
        };
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div id="Msg"></div>
    </form>
</body>
</html>
