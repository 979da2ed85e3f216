<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_3Hmisaffiche" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>发布公告</title>
    <script type="text/javascript">
        // 发布: the notice's text goes up in TxtBox (the body of a notice without an attachment).
        function setTextValue() { document.getElementById("TxtBox").value = document.getElementById("Body").value; }
    </script>
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data">
        <input type="hidden" id="TxtBox" runat="server" />
        <table cellpadding="3">
            <tr><td>标题</td><td><input type="text" id="Subject" runat="server" size="40" /></td></tr>
            <tr><td>发布人</td><td><input type="text" id="Author" runat="server" /></td></tr>
            <tr><td>关键词</td><td><input type="text" id="Tag" runat="server" /></td></tr>
            <tr><td>日期</td><td><input type="text" id="FileDate" runat="server" /></td></tr>
            <tr><td>密级</td><td><select id="MJID" runat="server"></select> 紧急程度 <select id="Emy" runat="server"></select></td></tr>
            <tr><td>内容</td><td><textarea id="Body" rows="8" cols="50"></textarea></td></tr>
            <tr><td>说明</td><td><textarea id="Description" runat="server" rows="2" cols="50"></textarea></td></tr>
            <tr><td>附件</td><td><input type="file" id="UPDataFile" runat="server" /></td></tr>
        </table>
        <input type="button" id="SubMit" runat="server" value="发布" />
        <input type="button" id="Closet" runat="server" value="关闭" />
    </form>
</body>
</html>
