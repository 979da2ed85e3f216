<%@ Page Language="C#" AutoEventWireup="false" Inherits="HtmlEdit_UpLoadImg" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>插入图片</title>
    <script type="text/javascript">
        // The dialog frame's functions (GetdialogArguments: the editor that opened it, closeWin) where the page is its own parent.
        function GetdialogArguments() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
        // The upload's progress (Getprogess) while the form is posted.
        function startprogress() {
            document.getElementById("UpDateWin").style.display = "";
            HtmlEdit_UpLoadImg.Getprogess("<%= UploadID %>", function (r) {
                var s = r.value || [];
                document.getElementById("UpDateWin").innerText = s.length > 5 ? s[2] + " / " + s[1] + "  " + s[3] + "  " + s[5] : "上传中...";
                if (s[0] != "completed" && s[0] != "error") setTimeout(startprogress, 500);
            });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data" onsubmit="startprogress()">
        <p><input type="file" id="File1" runat="server" accept="image/*" /></p>
        <asp:Button ID="Button2" runat="server" Text="插入" />
        <div id="UpDateWin" runat="server" style="display: none"></div>
        <div id="MesBox" runat="server"></div>
    </form>
</body>
</html>
