<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_TaoYongZW" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>套用正文模板</title>
    <script type="text/javascript">
        // The dialog frame's function where the page is its own parent.
        function closeWin() { window.close(); }
        // The frame's 套用 (172 Card_OT, zwmb): the template chosen is posted back.
        function fMtdo(id) { document.getElementById("TaoCID").value = id; document.forms[0].submit(); }
    </script>
</head>
<body style="margin: 0">
    <form id="FormTYZW" runat="server">
        <input type="hidden" id="TaoCID" runat="server" />
        <iframe id="IFRAME_ZW" runat="server" frameborder="0" style="width:100%;height:360px"></iframe>
    </form>
</body>
</html>
