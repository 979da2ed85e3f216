<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessModel_Edit" %>
<html>
<head id="Head1" runat="server"><title>流程模板</title></head>
<body>
<form id="form1" runat="server">
<h3><asp:Label ID="titleText" runat="server" /></h3>
<table id="ProTab" runat="server">
<tr><td>模板名称</td><td><input id="Name" type="text" runat="server" /></td></tr>
<tr><td>所属</td><td><select id="Ower" runat="server"></select></td></tr>
</table>
<div id="MoBanDiv" runat="server"><iframe id="MailToList" runat="server" width="100%" height="200"></iframe></div>
<div id="BiaoDanDiv" runat="server"><iframe id="MailBdList" runat="server" width="100%" height="200"></iframe></div>
<input id="OK" type="button" runat="server" />
</form>
</body>
</html>
