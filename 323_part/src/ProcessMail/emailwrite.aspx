<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_EmailWrite" EnableEventValidation="false" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>写邮件</title>
    <script type="text/javascript">
        // The send button: the editor's HTML into its box before the postback.
        function AttachSubmit() { EditSave(); }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <table>
            <tr><td>位置</td><td><input type="text" id="path" runat="server" readonly /></td></tr>
            <tr><td>主题</td><td><input type="text" id="Subject" runat="server" /></td></tr>
            <tr><td>作者</td><td><input type="text" id="Author" runat="server" /> 日期 <input type="text" id="FileDate" runat="server" /></td></tr>
            <tr><td>标签</td><td><input type="text" id="Tag" runat="server" /></td></tr>
            <tr><td>密级</td><td><select id="MjID" runat="server"></select> 缓急 <select id="Emy" runat="server"></select></td></tr>
            <tr><td>摘要</td><td><textarea id="Description" runat="server"></textarea></td></tr>
            <tr><td>正文</td><td><uc:EditControl ID="EditControl1" runat="server" /></td></tr>
            <tr><td>或文件</td><td><input type="file" id="File1" runat="server" /></td></tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="发送" UseSubmitBehavior="false" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
