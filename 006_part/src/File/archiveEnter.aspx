<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="File_ArchiveEnter" %>
<html>
<head>
    <title>录入多个文件</title>
    <script type="text/javascript">
        // An edited cell goes into the page's list at once (Ajax blur_saveEnter); 保存 writes the list.
        function save(id, field, el) { File_ArchiveEnter.blur_saveEnter(id, field, el.value); }
    </script>
</head>
<body>
<form id="archivefileList" runat="server">
    <asp:Label ID="FileTitle" runat="server" Text="卷内目录" />
    <table id="ftb" runat="server">
        <tr><td>案卷号:</td><td><asp:Label ID="lb_arCNo" runat="server" /></td><td>档号:</td><td><asp:Label ID="lb_arNO" runat="server" /></td><td>全宗号:</td><td><asp:Label ID="lb_allTno" runat="server" /></td></tr>
        <tr><td>题名:</td><td colspan="5"><asp:Label ID="lb_subject" runat="server" /></td></tr>
        <tr><td>分类号:</td><td><asp:Label ID="lb_classno" runat="server" /></td><td>主题词:</td><td><asp:Label ID="lb_subjectKey" runat="server" /></td><td>地理代码:</td><td><asp:Label ID="lb_GeogID" runat="server" /></td></tr>
    </table>
    <asp:DataGrid ID="DataGrid1" runat="server" EnableViewState="false" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" AllowCustomPaging="true" PageSize="10">
        <PagerStyle Visible="false" />
        <Columns>
            <asp:BoundColumn DataField="PieceNum" HeaderText="件号" />
            <asp:TemplateColumn HeaderText="题名"><ItemTemplate><input id="Title" runat="server" type="text" value='<%# Eval("Subject") %>' onblur='<%# "save(" + Eval("ID") + ",\"Subject\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="文号"><ItemTemplate><input id="FileNo" runat="server" type="text" value='<%# Eval("FileNo") %>' onblur='<%# "save(" + Eval("ID") + ",\"FileNo\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="日期"><ItemTemplate><input type="text" value='<%# Eval("FileDate", "{0:yyyy-MM-dd}") %>' onblur='<%# "save(" + Eval("ID") + ",\"FileDate\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="编号"><ItemTemplate><input type="text" value='<%# Eval("Tag") %>' onblur='<%# "save(" + Eval("ID") + ",\"Tag\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="责任者"><ItemTemplate><input id="Assumer" runat="server" type="text" value='<%# Eval("Author") %>' onblur='<%# "save(" + Eval("ID") + ",\"Author\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="页数"><ItemTemplate><input type="text" size="3" value='<%# Eval("Pages") %>' onblur='<%# "save(" + Eval("ID") + ",\"Pages\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:BoundColumn DataField="PageNo" HeaderText="页号" />
            <asp:TemplateColumn HeaderText="密级"><ItemTemplate><select onchange='<%# "save(" + Eval("ID") + ",\"MJID\",this)" %>'><%# MjList(Eval("MJID")) %></select></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="类型"><ItemTemplate><select onchange='<%# "save(" + Eval("ID") + ",\"Suffix\",this)" %>'><%# SuffixList(Eval("Suffix")) %></select></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="紧急程度"><ItemTemplate><select onchange='<%# "save(" + Eval("ID") + ",\"Emergency\",this)" %>'><%# HjList(Eval("Emergency")) %></select></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="备注"><ItemTemplate><input id="Remark" runat="server" type="text" value='<%# Eval("Description") %>' onblur='<%# "save(" + Eval("ID") + ",\"Description\",this)" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:ButtonColumn CommandName="Delete" Text="删除" />
        </Columns>
    </asp:DataGrid>
    共<asp:Label ID="PageCount" runat="server" />页 第<asp:Label ID="CurrentPage" runat="server" />页
    <asp:LinkButton ID="firstpage" runat="server" Text="首页" /> <asp:LinkButton ID="prevpage" runat="server" Text="上一页" />
    <asp:LinkButton ID="nextpage" runat="server" Text="下一页" /> <asp:LinkButton ID="lastpage" runat="server" Text="末页" />
    <asp:TextBox ID="PageNo" runat="server" Columns="3" /><asp:ImageButton ID="goPage" runat="server" AlternateText="转到" />
    <br />
    <input id="C1" runat="server" type="checkbox" />复制上一条
    <input id="Button2" runat="server" type="button" value="添加" />
    <input id="Submit1" runat="server" type="submit" value="保存" />
    <asp:Button ID="Button1" runat="server" Text="关闭" OnClientClick="window.close();return false;" />
</form>
</body>
</html>
