<%@ Page Language="C#" Inherits="GeogMap_Add_Map" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加地图</title>
    <script type="text/javascript">
        // The dialog frame's functions (GetdialogArguments, closeWin) where the page is its own parent.
        function GetdialogArguments() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <p>地图名称: <input type="text" id="GeogText" runat="server" /></p>
        <p>地图图片: <input type="file" id="File1" runat="server" /></p>
        <input type="button" id="Button1" runat="server" value="上传" />
    </form>
</body>
</html>
