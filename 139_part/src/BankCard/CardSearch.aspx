<%@ Page Language="C#" AutoEventWireup="false" Inherits="BankCard_CardSearch" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>银行卡检索</title>
    <script type="text/javascript">
        var CurCat = 0, CurCard = 0;
        function Search() {
            document.getElementById("SeachData").src = "CardMessage.aspx?Key=" + encodeURIComponent(document.getElementById("SeachKey").value);
        }
        function OpenCat(id) { CurCat = id; document.getElementById("SeachData").src = "CardMessage.aspx?CID=" + id; }
        function OpenCard(id) { CurCard = id; window.frames[1].window.location = "CardExt.aspx?CID=" + id; }
        function openDlg(url) {
            if (window.showModalDialog) { window.showModalDialog(url); if (CurCat) OpenCat(CurCat); } else window.open(url);
        }
        function DelCard() {
            if (CurCard && confirm("你真的要删除吗?")) BankCard_CardSearch.DelFile(CurCard, function () { if (CurCat) OpenCat(CurCat); else Search(); });
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <table id="SearchTable" runat="server"><tr><td>
            <input type="text" id="SeachKey" runat="server" />
            <input type="button" value="检索" onclick="Search()" />
            <a href="CardSearch.aspx?Quit=true">退出</a>
        </td></tr></table>
        <input type="button" id="ADDF" value="添加目录" disabled="disabled" onclick="openDlg('CardAddCate.aspx?CID=' + CurCat)" />
        <input type="button" id="Addfile" value="添加卡片" disabled="disabled" onclick="openDlg('CardAddFile.aspx?ID=' + CurCat)" />
        <input type="button" value="删除卡片" onclick="DelCard()" />
        <iframe id="SeachData" runat="server" width="100%" height="250"></iframe>
        <iframe id="CardData" name="CardData" width="100%" height="350"></iframe>
        <asp:Label ID="Java" runat="server" />
    </form>
</body>
</html>
