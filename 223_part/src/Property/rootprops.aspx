<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_RootProp" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>属性</title>
</head>
<body>
    <table>
        <tr><td>性质:</td><td><%= HttpUtility.HtmlEncode(XZ) %></td></tr>
<% if (fType == "NET") { %>
        <tr><td>描述:</td><td><%= HttpUtility.HtmlEncode(Netdesc) %></td></tr>
<% } else { %>
        <tr><td>服务器:</td><td><%= HttpUtility.HtmlEncode(urlsv) %> <%= HttpUtility.HtmlEncode(SVdesc) %></td></tr>
<% } if (fType == "DB") { %>
        <tr><td>数据库:</td><td><%= HttpUtility.HtmlEncode(urldb) %> <%= HttpUtility.HtmlEncode(DBdesc) %></td></tr>
        <tr><td>公告目录:</td><td><%= HttpUtility.HtmlEncode(gAID) %></td></tr>
        <tr><td>预立卷目录:</td><td><%= HttpUtility.HtmlEncode(gARCpreID) %></td></tr>
        <tr><td>论坛目录:</td><td><%= HttpUtility.HtmlEncode(gBbsID) %></td></tr>
        <tr><td>发件箱:</td><td><%= HttpUtility.HtmlEncode(gSendID) %></td></tr>
        <tr><td>收件箱:</td><td><%= HttpUtility.HtmlEncode(gInbox) %></td></tr>
<% } %>
    </table>
</body>
</html>
