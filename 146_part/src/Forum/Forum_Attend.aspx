<%@ Page Language="C#" AutoEventWireup="false" ValidateRequest="false" Inherits="Forum_Attend" %>
<%@ Register Src="~/Forum/Forum_Head.ascx" TagPrefix="uc" TagName="Head" %>
<%@ Register Src="~/Forum/Forum_Foot.ascx" TagPrefix="uc" TagName="Foot" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>回复</title></head>
<body style="font-size:12px">
<form id="Form1" runat="server" enctype="multipart/form-data">
    <uc:Head ID="Forum_Head1" runat="server" />
    回复给 <input type="text" id="Text1" runat="server" /> <input type="checkbox" id="Checkbox1" runat="server" />隐藏身份<br />
    <textarea id="Text" rows="10" cols="60" onchange="document.getElementById('Hidden1').value = this.value"></textarea><br />
    附件 <input type="file" name="File1" /><br />
    <input type="hidden" id="Hidden1" runat="server" />
    <input type="button" id="Button" runat="server" value="回复" />
    <uc:Foot ID="Forum_Foot1" runat="server" />
</form>
</body>
</html>
