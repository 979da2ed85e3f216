<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailExt_Add" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加附件</title>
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
        <p>标题: <asp:TextBox ID="subject" runat="server" /> 日期: <asp:TextBox ID="filedate" runat="server" /></p>
        <p><input type="file" id="file" runat="server" /></p>
        <asp:Button ID="Submit" runat="server" Text="上传" />
        <span id="progress"></span>
    </form>
</body>
</html>
