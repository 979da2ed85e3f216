<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_mireMexAddFile" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新建文件</title>
    <script type="text/javascript">
        // The dialog takes the size of the page that its links open in it.
        function rushwin(w, h) { window.dialogWidth = w + "px"; window.dialogHeight = h + "px"; }
    </script>
</head>
<body>
    <form id="Form_AddFile" runat="server">
        <table cellpadding="3">
            <tr><td id="TdPath" runat="server" colspan="2"></td></tr>
            <tr><td>类型</td><td><asp:DropDownList ID="Suffix" runat="server" /></td></tr>
            <tr><td>日期</td><td><input type="text" id="FileDate" runat="server" /></td></tr>
            <tr>
                <td id="TdA" runat="server" colspan="2">
                    <asp:LinkButton ID="HL_HTML" runat="server" Text="网页文件" />
                    <asp:LinkButton ID="LAddMoreFile" runat="server" Text="录入多个文件" />
                </td>
            </tr>
            <tr><td colspan="2" align="center"><input type="button" id="butSubmit" runat="server" value="确定" /></td></tr>
        </table>
    </form>
</body>
</html>
