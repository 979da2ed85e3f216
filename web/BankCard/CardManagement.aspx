<%@ Page Language="C#" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<%-- The bank-card module's frame, which 072's top bar (银行卡) and 132's login open and no part holds: the tree, and 139's card search beside it. --%>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>银行卡</title>
    <script type="text/javascript">
        function openCat(id) { document.getElementById("Search").contentWindow.OpenCat(id); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <table width="100%"><tr>
            <td valign="top" width="220"><uc:MisTreeView ID="MisTreeView1" runat="server" JavaScript="openCat(el.id);" /></td>
            <td valign="top"><iframe id="Search" src="CardSearch.aspx" width="100%" height="600"></iframe></td>
        </tr></table>
    </form>
</body>
</html>
