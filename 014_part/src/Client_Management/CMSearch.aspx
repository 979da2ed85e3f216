<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMSearch" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>客户资料</title>
    <script type="text/javascript">
        function Search() {
            document.getElementById("SeachData").src = "CMMessage.aspx?Key=" + encodeURIComponent(document.getElementById("SeachKey").value);
        }
        function ShowFiles(id) {
            document.getElementById("FileData").src = "CMFileList.aspx?CID=" + id;
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="text" id="SeachKey" runat="server" />
        <input type="button" value="检索" onclick="Search()" />
        <a href="#" onclick="document.getElementById('SeachData').src='CMMessage.aspx?CID=<%= ClsPub.cUserCMID %>';return false;">客户分类</a>
        <a href="CMSearch.aspx?Quit=true">退出</a>
        <iframe id="SeachData" runat="server" src="CMMessage.aspx?Key=" width="100%" height="300"></iframe>
        <iframe id="FileData" name="FileData" width="100%" height="300"></iframe>
    </form>
</body>
</html>
