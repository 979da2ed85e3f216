<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMAddFile" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加文件</title>
    <script type="text/javascript">
        function emode() { document.getElementById("Type").value = "0"; }
        function hightmode() { document.getElementById("Type").value = "1"; }
        function setTextValue() { }
    </script>
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data">
        位置 <input type="text" id="path" runat="server" readonly="readonly" /><br />
        标题 <input type="text" id="Subject" runat="server" /><br />
        作者 <input type="text" id="Author" runat="server" /><br />
        主题词 <input type="text" id="Tag" runat="server" /><br />
        日期 <input type="text" id="FileDate" runat="server" /><br />
        密级 <select id="MjID" runat="server"></select>
        紧急程度 <select id="Emy" runat="server"></select><br />
        描述 <textarea id="Description" runat="server"></textarea><br />
        上传 <input type="file" id="UPDataFile" runat="server" /><br />
        <asp:HyperLink ID="Txt" runat="server" NavigateUrl="#">文本</asp:HyperLink>
        <asp:HyperLink ID="Htm" runat="server" NavigateUrl="#">超文本</asp:HyperLink>
        <input type="hidden" id="Type" runat="server" /><br />
        <textarea id="TxtBox" runat="server" rows="10" cols="60"></textarea><br />
        <input type="button" id="ImageButton1" value="确定" runat="server" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
