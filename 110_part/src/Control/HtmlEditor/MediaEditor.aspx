<%@ Page Language="C#" AutoEventWireup="false" Inherits="Control_HtmlEditor_MediaEditor" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>编辑</title>
    <script type="text/javascript">
        // The editor: its body is the frame EditFrame (MediaEditor/blankpage.aspx, the entry's stored HTML); the buttons
        // run the browser's editing commands there (插入签名: the user's signature picture, which 上传签名 stores).
        function EditDoc() { return window.frames["EditFrame"].document; }
        function EditCmd(cmd, arg) { EditDoc().body.focus(); EditDoc().execCommand(cmd, false, arg || null); }
    </script>
</head>
<body style="margin: 0">
    <div style="font-size: 12px">
        <a href="javascript:EditCmd('bold')"><b>B</b></a>
        <a href="javascript:EditCmd('italic')"><i>I</i></a>
        <a href="javascript:EditCmd('underline')"><u>U</u></a>
        <a href="javascript:EditCmd('insertImage', '<%= ResolveUrl("~/file/getImgData.aspx") %>?XType=ReadScript')">插入签名</a>
        <a href="UploadImg.aspx" target="UploadFrame" onclick="document.getElementById('UploadFrame').style.display = ''">上传签名</a>
    </div>
    <iframe id="UploadFrame" name="UploadFrame" style="display: none; width: 100%; height: 60px; border: 0"></iframe>
    <iframe name="EditFrame" style="width: 100%; height: 90%; border: 1px solid #aaa"
        src="MediaEditor/blankpage.aspx?CID=<%= CID %>&TAB=<%= Server.UrlEncode(TAB) %>&SV=<%= Server.UrlEncode(pramSV) %>&DB=<%= Server.UrlEncode(pramDB) %>&MType=<%= Server.UrlEncode(MType) %>&Text=<%= Server.UrlEncode(Text) %>"></iframe>
</body>
</html>
