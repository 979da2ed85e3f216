<%@ Page Language="C#" AutoEventWireup="false" ValidateRequest="false" Inherits="Forum_Newfile" %>
<%@ Register Src="~/Forum/Forum_Head.ascx" TagPrefix="uc" TagName="Head" %>
<%@ Register Src="~/Forum/Forum_Foot.ascx" TagPrefix="uc" TagName="Foot" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>发表新主题</title></head>
<body style="font-size:12px">
<form id="Form1" runat="server" enctype="multipart/form-data">
    <uc:Head ID="Forum_Head1" runat="server" />
    主题 <input type="text" id="subject" runat="server" /><br />
    内容 <textarea id="Text" rows="10" cols="60" onchange="document.getElementById('Hidden1').value = this.value"></textarea><br />
    附件 <input type="file" name="File1" /><br />
    <input type="hidden" id="Hidden1" runat="server" />
    <input type="button" id="Button" runat="server" value="发表" />
    <uc:Foot ID="Forum_Foot1" runat="server" />
</form>
</body>
</html>
