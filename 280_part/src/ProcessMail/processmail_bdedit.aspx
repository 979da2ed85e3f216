<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessMail_BdEdit" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html><head><title>表单编辑</title>
<script type="text/javascript">
function dropFieldChange() { }
</script></head>
<body>
<form id="formEdit" runat="server">
<table><tr><td>字段 <asp:DropDownList ID="DropDownField" runat="server" /> 步骤 <asp:DropDownList ID="DpDownPMailto" runat="server" /></td></tr>
<tr><td id="tdZiLen" runat="server"></td></tr></table>
<input id="FCID" runat="server" type="hidden" />
<uc:EditControl ID="EditControl1" runat="server" />
<asp:Button ID="butSave" runat="server" Text="保存" />
</form>
</body></html>
