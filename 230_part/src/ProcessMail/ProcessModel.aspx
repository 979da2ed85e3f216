<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessModel" %>
<%@ Register Src="~/ProcessMail/ProcessModel_MailTpl.ascx" TagPrefix="uc" TagName="MailTpl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择流程模板</title>
    <script type="text/javascript">
        // The template list (039) calls chmodel with the picked template; 确定 applies it.
        function chmodel(PMID) { document.getElementById("PMid").value = PMID; }
        // The dialog frame's functions where the page is its own parent: the opener reads the mail's steps again
        // (GetProcess); reached by its address, there is none to tell.
        function GetdialogArguments() { return window.dialogArguments || window.opener || { GetProcess: function () { } }; }
        function closeWin() { window.close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <uc:MailTpl ID="MailTpl1" runat="server" />
        <input type="hidden" id="PMid" runat="server" />
        <input type="button" id="Button1" runat="server" value="确定" />
    </form>
</body>
</html>
