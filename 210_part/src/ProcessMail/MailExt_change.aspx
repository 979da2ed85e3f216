<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailExt_change" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>更换附件</title>
    <script type="text/javascript">
        // The dialog frame's functions (GetdialogArguments, closeWin) where the page is its own parent.
        function GetdialogArguments() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
        // The upload's progress (AjaxProgress.Getprogess) while the form is posted.
        function startprogress() {
            setInterval(function () {
                AjaxProgress.Getprogess("<%= UploadID %>", function (r) {
                    if (r.value) document.getElementById("progress").innerText = r.value.join(" ");
                });
            }, 1000);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <p>附件: <asp:Label ID="Subjecttext" runat="server" /> <asp:Label ID="Fdatetext" runat="server" /></p>
        <p><input type="file" id="file" runat="server" /></p>
        <input type="submit" id="Button1" runat="server" value="更换" />
        <span id="progress"></span>
    </form>
</body>
</html>
