<%@ Page Language="C#" Inherits="ChatNew_msgbox" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>交谈请求</title>
    <script type="text/javascript">
        // The answer goes back to the window that opened the box (its dialog's return value: the action accepted, or "").
        function answer(value) { window.returnValue = value; window.close(); }
        function acceptChatPerson() { answer("askchat"); }
        function refuseChatPerson() { answer(""); }
        function acceptChatol() { answer("askol"); }
        function refuseChatol() { answer(""); }
        function acceptChatws_xs() { answer("askxs"); }
        function refuseChatws_xs() { answer(""); }
        function acceptChatws_js() { answer("askjs"); }
        function refuseChatws_js() { answer(""); }
    </script>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <table width="100%" cellpadding="4">
            <tr id="tr_tit" runat="server" style="display:none"><td><b>在线交谈</b></td></tr>
            <tr><td><span id="cn" runat="server"></span> <span id="at" runat="server"></span></td></tr>
            <tr><td align="center">
                <input type="button" id="ok" runat="server" style="visibility:hidden" value="确定" />
                <input type="button" id="cancel" runat="server" style="visibility:hidden" value="取消" onclick="window.close()" />
            </td></tr>
        </table>
    </form>
</body>
</html>
