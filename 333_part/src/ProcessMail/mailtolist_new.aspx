<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailToList_New" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>流程意见</title>
</head>
<body>
    <form id="form1" runat="server">
        <uc:EditControl ID="EditControl1" runat="server" />
    </form>
</body>
</html>
