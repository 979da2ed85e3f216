<%@ Page Language="C#" Inherits="FileList_FileList_More" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>更多</title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
