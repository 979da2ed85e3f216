<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="File_mireMexHtmlNewFile" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<%-- 046's 新建 and 332's 网页文件: a new HTML file in the folder ID (written). --%>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新建网页文件</title>
</head>
<body>
    <form id="Form1" runat="server">
        <div style="font-size: 12px">标题: <input type="text" id="Subject" runat="server" size="60" /></div>
        <uc:EditControl ID="EditControl1" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="保存" />
    </form>
</body>
</html>
