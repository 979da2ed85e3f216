<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_ImgPhoto" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
</head>
<body></body>
</html>
