<%@ Page Language="C#" AutoEventWireup="false" Inherits="BankCard_CardExt" %>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>卡片</title>
    <script type="text/javascript">
        // The user may write the entry: its edit page (341's cardedit.aspx beside this one) is offered.
        function openEdit() { document.getElementById("EditLink").style.display = ""; }
        function ColesEdit() { document.getElementById("EditLink").style.display = "none"; }
        function editCard() { location.href = "cardedit.aspx?CID=" + document.getElementById("CId").value; }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="hidden" id="CId" runat="server" />
        <asp:Label ID="Mess" runat="server" ForeColor="Red" />
        <table width="100%">
            <tr><td>路径</td><td><textarea id="Path" runat="server" rows="2" cols="60"></textarea></td></tr>
            <tr><td><asp:Label ID="SubjectName" runat="server" /></td><td><input type="text" id="Subject" runat="server" size="60" /></td></tr>
            <tr><td><asp:Label ID="AuthorName" runat="server" /></td><td><input type="text" id="Author" runat="server" /></td></tr>
            <tr><td><asp:Label ID="TagName" runat="server" /></td><td><input type="text" id="Tag" runat="server" /></td></tr>
            <tr><td><asp:Label ID="FLHName" runat="server" /></td><td><input type="text" id="FLH" runat="server" /></td></tr>
            <tr><td><asp:Label ID="FileDateName" runat="server" /></td><td><input type="text" id="FileDate" runat="server" /></td></tr>
            <tr><td><asp:Label ID="QuantityName" runat="server" /></td><td><input type="text" id="Quantity" runat="server" /></td></tr>
            <tr><td><asp:Label ID="GeogIdName" runat="server" /></td><td><input type="text" id="GeogId" runat="server" /> <asp:Label ID="GeogMap" runat="server" /></td></tr>
            <tr><td><asp:Label ID="ArchiveNoName" runat="server" /></td><td><input type="text" id="ArchiveNo" runat="server" /></td></tr>
            <tr><td><asp:Label ID="GDBHName" runat="server" /></td><td><input type="text" id="GDBH" runat="server" /></td></tr>
            <tr><td><asp:Label ID="DescriptionName" runat="server" /></td><td><textarea id="Description" runat="server" rows="4" cols="60"></textarea></td></tr>
        </table>
        <asp:DataGrid ID="DataGrid1" runat="server" Width="100%" />
        <asp:LinkButton ID="GetDate" runat="server" Text="刷新" />
        <a id="EditLink" href="javascript:editCard()" style="display:none">编辑</a>
        <asp:Label ID="Java" runat="server" />
    </form>
</body>
</html>
