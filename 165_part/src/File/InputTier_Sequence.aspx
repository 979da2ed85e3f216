<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="File_InputTier_Sequence" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>顺序号</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table>
            <tr><td>路径</td><td><%= Server.HtmlEncode(path ?? "") %></td></tr>
            <tr><td>题名</td><td><%= Server.HtmlEncode(subj ?? "") %></td></tr>
            <tr><td>顺序号</td><td><%= Server.HtmlEncode(fileno ?? "") %></td></tr>
            <tr><td>新顺序号</td><td><input type="text" id="Text1" runat="server" /></td></tr>
            <tr><td colspan="2" align="center"><asp:Button ID="Button1" runat="server" Text="确定" UseSubmitBehavior="false" />
                <input type="button" value="取消" onclick="window.close()" /></td></tr>
        </table>
    </form>
</body>
</html>
