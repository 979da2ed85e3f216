<%@ Page Language="C#" AutoEventWireup="false" Inherits="Moveto" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>移动</title>
    <base target="_self" />
    <script type="text/javascript">
        // The tree's click (MisTreeView1.JavaScript): the folder chosen, the tree closed, its path shown.
        function pulldown(el) { el.style.display = el.style.display == "none" ? "" : "none"; }
        function Getpath(id) { return Moveto.GetPath(id).value; }
    </script>
</head>
<body style="font-size: 12px">
    <form id="Form1" runat="server">
        <div>移动: <%= HttpUtility.HtmlEncode(path) %></div>
        <div>到: <input type="text" id="searchPath" runat="server" readonly="readonly" size="40" onclick="pulldown(pdT)" />
            <input type="hidden" id="CID" runat="server" /></div>
        <div id="pdT" style="display: none"><uc:MisTreeView ID="MisTreeView1" runat="server" /></div>
        <asp:Button ID="Button1" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
