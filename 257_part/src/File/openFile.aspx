<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_openFile" %>
<html>
<head><title><%= Server.HtmlEncode(strT) %></title></head>
<body style="margin:0">
    <iframe src="<%= src %>" style="width:100%;height:100%;border:0"></iframe>
</body>
</html>
