<%@ Page Language="C#" AutoEventWireup="false" Inherits="Control_HtmlEditor_MediaEditor_blankpage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
</head>
<body id="EditBody" runat="server" contenteditable="true" style="font-size: 12px"></body>
</html>
