<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="File_ExchangeZW" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>更换</title>
    <script type="text/javascript">
        // The upload's progress, as the page's Ajax Getprogess tells it, while the form goes up.
        function startprogress() {
            File_ExchangeZW.Getprogess("<%= UploadID %>", function (r) {
                var s = r.value || [];
                document.getElementById("Progress").innerHTML = s.length > 5 ? s[2] + " / " + s[1] + " " + s[3] + " " + s[5] : "";
                if (s[0] != "completed" && s[0] != "error") setTimeout(startprogress, 500);
            });
        }
        // Opened as its own window (258's photo): the answer's parent.closeWin() is this page's.
        function closeWin() { window.close(); }
    </script>
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data">
        <table cellpadding="3">
            <tr><td>标题</td><td><asp:Label ID="Subjecttext" runat="server" /> <asp:Label ID="Typetext" runat="server" /></td></tr>
            <tr><td>日期</td><td><asp:Label ID="Fdatetext" runat="server" /></td></tr>
            <tr><td>文件</td><td><input type="file" name="File1" /></td></tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="上传" /> <span id="Progress"></span>
    </form>
</body>
</html>
