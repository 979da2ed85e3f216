<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_Test_SaveFrom" ValidateRequest="false" %>
<html><head><title>SaveFrom</title></head>
<body>
<form id="form1" runat="server">
<div id="PageForm" runat="server"><input id="T1" runat="server" type="text" RalveVex="true" ofType="0" Decription="单行" CanWrite="" /><input id="T2" runat="server" type="text" RalveVex="true" ofType="1" Decription="密码" CanWrite="" /><input id="T3" runat="server" type="text" RalveVex="true" ofType="2" Decription="文件" CanWrite="" /><input id="T4" runat="server" type="text" RalveVex="true" ofType="3" Decription="单选" CanWrite="" /><input id="T5" runat="server" type="text" RalveVex="true" ofType="4" Decription="复选" CanWrite="" /><textarea id="T6" runat="server" RalveVex="true" ofType="5" Decription="多行" CanWrite=""></textarea></div>
<textarea id="TextArea1" runat="server" cols="80" rows="6"></textarea>
<asp:Button ID="SaveButton" runat="server" Text="保存" />
</form>
</body></html>
