<%@ Page Language="C#" AutoEventWireup="false" Inherits="CardEdit" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>编辑条目</title>
    <script type="text/javascript">
        var currentcolor;
        // An attachment's title, number or date changed: 保存 writes them too.
        function ChText() { document.getElementById("ChTextBox").value = "1"; }
        // A dialog in a frame of this page (the attachment upload, an attachment's content); its page
        // calls refreshPgee (the list read again) and closeWin on this page, its parent.
        function fGhzw(url, w, h) {
            var d = document.getElementById("DlgFrame");
            d.style.width = w + "px"; d.style.height = h + "px"; d.src = url; d.style.display = "";
        }
        function closeWin() { document.getElementById("DlgFrame").style.display = "none"; }
        function refreshPgee() { closeWin(); __doPostBack("GetDate", ""); }
        // An attachment's 浏览 link: the entry's window (257) with that attachment ("id|seq").
        function openfile(sv, db, id, suffix, win) {
            window.open("../File/openFile.aspx?sv=" + encodeURIComponent(sv) + "&db=" + encodeURIComponent(db) + "&cid=" + encodeURIComponent(id));
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:Label ID="Mess" runat="server" />
        <div id="tabsB" runat="server">
            <table cellpadding="3">
                <tr><td><asp:Label ID="SubjectName" runat="server" /></td><td><input type="text" id="Subject" runat="server" /></td></tr>
                <tr><td>分类路径</td><td><textarea id="Path" runat="server" rows="2" cols="40"></textarea></td></tr>
                <tr><td><asp:Label ID="AuthorName" runat="server" /></td><td><input type="text" id="Author" runat="server" /></td></tr>
                <tr><td><asp:Label ID="TagName" runat="server" /></td><td><input type="text" id="Tag" runat="server" /></td></tr>
                <tr><td><asp:Label ID="FLHName" runat="server" /></td><td><input type="text" id="FLH" runat="server" /></td></tr>
                <tr><td><asp:Label ID="FileDateName" runat="server" /></td><td><input type="text" id="FileDate" runat="server" /></td></tr>
                <tr><td><asp:Label ID="QuantityName" runat="server" /></td><td><input type="text" id="Quantity" runat="server" /></td></tr>
                <tr><td><asp:Label ID="GeogIdName" runat="server" /></td><td><input type="text" id="GeogId" runat="server" /></td></tr>
                <tr><td><asp:Label ID="ArchiveNoName" runat="server" /></td><td><input type="text" id="ArchiveNo" runat="server" /></td></tr>
                <tr><td><asp:Label ID="GDBHName" runat="server" /></td><td><input type="text" id="GDBH" runat="server" /></td></tr>
                <tr><td><asp:Label ID="DescriptionName" runat="server" /></td><td><textarea id="Description" runat="server" rows="3" cols="40"></textarea></td></tr>
            </table>
            <div>附件 <asp:HyperLink ID="Ext_Add" runat="server" NavigateUrl="javascript:void(0)" Text="添加" /></div>
            <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" CellPadding="3">
                <Columns>
                    <asp:TemplateColumn HeaderText="序号"><ItemTemplate><asp:TextBox ID="Seq" runat="server" Columns="3" Text='<%# DataBinder.Eval(Container.DataItem, "Sequence") %>' /></ItemTemplate></asp:TemplateColumn>
                    <asp:TemplateColumn HeaderText="标题"><ItemTemplate><span id="Suffix" runat="server"></span><asp:TextBox ID="Subject" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Subject") %>' /></ItemTemplate></asp:TemplateColumn>
                    <asp:TemplateColumn HeaderText="日期"><ItemTemplate><asp:TextBox ID="Date" runat="server" Columns="10" Text='<%# DataBinder.Eval(Container.DataItem, "HtmlDate") %>' /></ItemTemplate></asp:TemplateColumn>
                    <asp:TemplateColumn HeaderText="浏览" />
                    <asp:TemplateColumn HeaderText="内容"><ItemTemplate> <asp:HyperLink runat="server" NavigateUrl="javascript:void(0)" Text="更换" /></ItemTemplate></asp:TemplateColumn>
                    <asp:ButtonColumn CommandName="Delete" Text="删除" />
                    <asp:BoundColumn DataField="ID" HeaderText="ID" />
                    <asp:BoundColumn DataField="Sequence" HeaderText="顺序" />
                </Columns>
            </asp:DataGrid>
        </div>
        <p>
            <asp:LinkButton ID="Ext_OK" runat="server" Text="保存" />
            <asp:LinkButton ID="Linkbutton1" runat="server" Text="保存" />
            <asp:LinkButton ID="GetDate" runat="server" Text="刷新" />
            <asp:LinkButton ID="Ext_Canceled" runat="server" Text="取消" />
        </p>
        <input type="hidden" id="CId" runat="server" />
        <input type="hidden" id="ChTextBox" runat="server" />
        <asp:Label ID="Java" runat="server" />
    </form>
    <iframe id="DlgFrame" style="display: none; position: absolute; left: 40px; top: 40px; background: #fff; border: 1px solid #888"></iframe>
</body>
</html>
