<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessMail_BDnew" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>上传表单</title>
</head>
<body>
    <form id="frmMain" runat="server" enctype="multipart/form-data">
        <p>表单文件: <asp:FileUpload ID="FileUpload1" runat="server" /></p>
        <input type="submit" id="butSumbit" runat="server" value="上传" />
        <input type="button" value="取消" onclick="window.close();" />
    </form>
</body>
</html>
