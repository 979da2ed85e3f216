<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessMail_BdEdit" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html><head><title>表单编辑</title>
<script type="text/javascript">
// A field picked goes into the form at the caret as one that 保存 keeps (runat, RalveVex): an entry's column, or a
// step's receiver (and date), shown (ofType 20, CanWrite the column or "step-n", "step-nd"); a step's opinion (ofType 9,
// PMMID the step). Its text, the item's after one sign, is what a mail's form matches a step by.
function dropFieldChange() {
    var list = window.event.srcElement, item = list.options[list.selectedIndex], id = "F" + new Date().getTime();
    var text = ("#" + item.text).replace(/"/g, "&quot;"), field = ' id="' + id + '" run' + 'at="server" RalveVex="true" Decription="' + text + '"';
    EditCmd("insertHTML", list.id == "DpDownPMailto"
        ? '<textarea' + field + ' ofType="9" PMMID="' + item.value + '">' + text + '</textarea>'
        : '<input type="text"' + field + ' ofType="20" CanWrite="' + item.value + '" value="' + text + '" />');
}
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
