<%@ Page Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_EMailAtt" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加附件</title>
    <script type="text/javascript">
        // The upload's progress, as Getprogess tells it, while the form goes up; the answer hands the file to the
        // dialog's opener (parent.GetdialogArguments().AddAtt) and closes it (parent.closeWin).
        function ShowProgress() {
            document.getElementById("UpDateWin").style.display = "";
            TWInfoManagement_EMailAtt.Getprogess("<%= UploadID %>", function (r) {
                var s = r.value || [];
                document.getElementById("UpDateWin").innerHTML = s.length > 5 ? s[2] + " / " + s[1] + " " + s[3] + " " + s[5] : "";
                if (s[0] != "completed" && s[0] != "error") setTimeout(ShowProgress, 500);
            });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data" onsubmit="setTimeout(ShowProgress, 500)">
        <p>文件 <input type="file" id="File1" runat="server" /> <asp:Button ID="Button2" runat="server" Text="上传" /></p>
        <div id="UpDateWin" runat="server" style="display:none"></div>
        <div id="MesBox" runat="server"></div>
    </form>
</body>
</html>
