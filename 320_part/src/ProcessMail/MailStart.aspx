<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailStart" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>发送流程邮件</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Image ID="SuffixPhoto" runat="server" /> <asp:Label ID="Subject" runat="server" /></h3>
        <table>
            <tr><td>作者: <asp:Label ID="Author" runat="server" /></td><td>编号: <asp:Label ID="Tag" runat="server" /></td></tr>
            <tr><td>密级: <asp:Label ID="MJId" runat="server" /></td><td>紧急程度: <asp:Label ID="Emy" runat="server" /></td></tr>
            <tr><td>短信: <asp:Label ID="SMS" runat="server" /></td><td>日期: <asp:Label ID="FileDate" runat="server" /></td></tr>
        </table>
        <asp:DataGrid ID="File_Ext" runat="server" AllowPaging="true" PageSize="10" />
        紧急程度: <select id="MailEmy" runat="server"></select>
        <asp:Button ID="Submit" runat="server" Text="发送" />
    </form>
</body>
</html>
