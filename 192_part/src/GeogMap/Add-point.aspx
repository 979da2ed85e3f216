<%@ Page Language="C#" AutoEventWireup="false" Inherits="GeogMap_Add_point" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加地图标记</title>
    <script type="text/javascript">
        // The dialog frame's functions (GetdialogArguments, closeWin) where the page is its own parent.
        function GetdialogArguments() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <p>标记名称: <input type="text" id="GeogText" runat="server" /></p>
        <p>显示方式: <select id="Select1" runat="server"><option value="1">图标和名称</option><option value="0">只显示图标</option></select></p>
        <input type="button" id="Button1" runat="server" value="确定" />
    </form>
</body>
</html>
