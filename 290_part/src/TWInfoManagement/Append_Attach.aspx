<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_Append_Attach" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加<%= TypeCN %></title>
    <script type="text/javascript">
        // The upload's progress, as AjaxProgress.Getprogess tells it, while the form goes up.
        function ShowProgress() {
            AjaxProgress.Getprogess("<%= UploadID %>", function (r) {
                var s = r.value || [];
                document.getElementById("Progress").innerHTML = s.length > 5 ? s[2] + " / " + s[1] + " " + s[3] + " " + s[5] : "";
                if (s[0] != "completed" && s[0] != "error") setTimeout(ShowProgress, 500);
            });
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data" onsubmit="setTimeout(ShowProgress, 500)">
        <table cellpadding="3">
            <tr><td><%= TypeCN %>标题</td><td><asp:TextBox ID="subject" runat="server" /></td></tr>
            <tr><td>日期</td><td><asp:TextBox ID="filedate" runat="server" /></td></tr>
            <tr><td>文件</td><td><input type="file" id="file" runat="server" /></td></tr>
        </table>
        <input type="submit" value="上传" /> <span id="Progress"></span>
    </form>
</body>
</html>
