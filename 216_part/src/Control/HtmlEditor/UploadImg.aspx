<%@ Page Language="C#" AutoEventWireup="false" Inherits="Control_HtmlEditor_UploadImg" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>上传签名</title>
    <script type="text/javascript">
        // The form posts into the frame PostFrame; the answer there calls its parent, this page: closeWin (the picture
        // stored) closes the dialog, or hides the frame that holds it (MediaEditor's UploadFrame).
        function closeWin() { if (window.frameElement) window.frameElement.style.display = "none"; else window.close(); }
    </script>
</head>
<body style="margin: 0; font-size: 12px">
    <form id="Form1" runat="server" enctype="multipart/form-data" target="PostFrame">
        <input type="file" id="file" runat="server" accept="image/*" />
        <asp:Button ID="Button1" runat="server" Text="上传" />
    </form>
    <iframe name="PostFrame" style="display: none"></iframe>
</body>
</html>
