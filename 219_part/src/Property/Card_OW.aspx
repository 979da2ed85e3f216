<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_OW" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>描述</title>
    <script type="text/javascript">
        // A choice on the left: the frame shows that description (its base address kept in lang).
        function Rdchange(tab) {
            var f = document.getElementById("IFMW");
            f.src = f.getAttribute("lang") + tab;
        }
        // Edit: the description open in the frame, in its editor.
        function fGhzw(url) {
            var src = document.getElementById("IFMW").src, m = /TAB=([^&]*)/.exec(src);
            window.open(url + (m ? m[1] : ""), "", "width=700,height=460,resizable=yes");
        }
    </script>
</head>
<body style="margin: 0">
    <form id="Form_OW" runat="server">
        <table width="100%" cellpadding="2">
            <tr>
                <td id="TDItem" runat="server" valign="top" style="width:100px"></td>
                <td valign="top"><iframe id="IFMW" runat="server" frameborder="0" style="width:100%;height:340px"></iframe></td>
            </tr>
            <tr><td colspan="2" align="right"><a id="AEdit" runat="server">编辑</a></td></tr>
        </table>
    </form>
</body>
</html>
