<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="updatafile" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>上传文件</title>
    <script type="text/javascript">
        // The form posts into the frame PostFrame, so this page goes on showing the upload's state
        // (Getprogess); the answer there calls its parent, this page: GetRightWindow (the window that
        // opened the dialog, its list read again) and closeWin.
        function GetRightWindow() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
        function startprogress() {
            updatafile.Getprogess("<%= UploadID %>", function (r) {
                var s = r.value || [];
                document.getElementById("progress").innerText = s.length > 5 ? s[2] + " / " + s[1] + "  " + s[3] + "  " + s[5] : "";
                if (s[0] != "completed" && s[0] != "error") setTimeout(startprogress, 500);
            });
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data" target="PostFrame">
        <div>位置: <asp:Label ID="Path" runat="server" /></div>
        <textarea id="CID" runat="server" style="display: none"></textarea>
        <p><input type="file" id="File1" runat="server" /></p>
        <p><input type="file" id="File2" runat="server" /></p>
        <p><input type="file" id="File3" runat="server" /></p>
        <p><input type="file" id="File4" runat="server" /></p>
        <p><input type="file" id="File5" runat="server" /></p>
        <asp:Button ID="Button2" runat="server" Text="上传" /> <span id="progress"></span>
    </form>
    <iframe name="PostFrame" style="display: none"></iframe>
</body>
</html>
