<%@ Page Language="C#" AutoEventWireup="false" Inherits="BankCard_CardAddFile" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新建文件</title>
</head>
<body>
    <form id="Form1" runat="server">
        <table cellpadding="3">
            <tr><td><asp:Label ID="SubjectName" runat="server" /></td><td><input type="text" id="Subject" runat="server" /></td></tr>
            <tr><td><asp:Label ID="AuthorName" runat="server" /></td><td><input type="text" id="Author" runat="server" /></td></tr>
            <tr><td><asp:Label ID="TagName" runat="server" /></td><td><input type="text" id="Tag" runat="server" /></td></tr>
            <tr><td><asp:Label ID="FLHName" runat="server" /></td><td><input type="text" id="FLH" runat="server" /></td></tr>
            <tr><td><asp:Label ID="FileDateName" runat="server" /></td><td><input type="text" id="FileDate" runat="server" /></td></tr>
            <tr><td><asp:Label ID="QuantityName" runat="server" /></td><td><input type="text" id="Quantity" runat="server" /></td></tr>
            <tr><td><asp:Label ID="GeogIdName" runat="server" /></td><td><input type="text" id="GeogId" runat="server" /></td></tr>
            <tr><td><asp:Label ID="DescriptionName" runat="server" /></td><td><input type="text" id="Description" runat="server" /></td></tr>
        </table>
        <input type="submit" id="ImageButton1" value="确定" runat="server" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
