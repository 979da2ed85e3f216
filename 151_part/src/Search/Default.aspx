<%@ Page Language="C#" AutoEventWireup="false" Inherits="Search_Default" %>
<%@ Register Src="LoginBar.ascx" TagName="LoginBar" TagPrefix="uc1" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>信息检索</title>
    <script type="text/javascript">
        // The module to search in: the link clicked is shown chosen.
        function chFindType(link) {
            var links = document.getElementById("FindType").getElementsByTagName("a");
            for (var i = 0; i < links.length; i++) links[i].style.fontWeight = "normal";
            link.style.fontWeight = "bold";
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:LoginBar ID="LoginBar1" runat="server" />
        <div id="FindType">
            <a href="#" style="font-weight:bold" onclick="chFindType(this);">档案</a>
            <a id="MisCM" runat="server" href="#">客户管理</a>
            <a id="MisFileBox" runat="server" href="#">信息通</a>
            <a id="MisFileBox_ZJ" runat="server" href="#">信息通专辑</a>
        </div>
        <input type="text" id="KeyWord" runat="server" />
        <input type="submit" id="FindButton" runat="server" value="检索" />
    </form>
</body>
</html>
