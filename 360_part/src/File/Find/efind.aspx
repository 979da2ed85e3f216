<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_Find_eFind" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>查找文件</title>
</head>
<body>
    <form id="form1" runat="server">
        <div>查找范围：<asp:Label ID="Path" runat="server" /></div>
        <div>
            <input type="radio" id="Radio1" name="RadioGroup" value="1" runat="server" />全库
            <input type="radio" id="Radio2" name="RadioGroup" value="2" runat="server" />当前目录
        </div>
        <div>关键字：<input type="text" id="searchKey" runat="server" /></div>
        <div>
            <asp:HyperLink ID="BS" runat="server" NavigateUrl="#">标识</asp:HyperLink>
            <asp:HyperLink ID="NO" runat="server" NavigateUrl="#">编号</asp:HyperLink>
            <asp:HyperLink ID="BLOG" runat="server" NavigateUrl="#">客户</asp:HyperLink>
            <asp:HyperLink ID="BLOGO" runat="server" NavigateUrl="#">组织</asp:HyperLink>
            <asp:HyperLink ID="BLOGU" runat="server" NavigateUrl="#">人员</asp:HyperLink>
            <asp:HyperLink ID="Searchhy" runat="server" NavigateUrl="#">搜索类</asp:HyperLink>
        </div>
        <div>最近<input type="text" id="SearchYear" value="3" size="3" runat="server" />年，或从
            <input type="text" id="Text2" size="10" runat="server" />到<input type="text" id="Text3" size="10" runat="server" /></div>
        <div><input type="checkbox" id="AnxAtr" runat="server" />附加属性
            <input type="checkbox" id="fulltext" runat="server" />全文
            <input type="checkbox" id="category" checked runat="server" />分类
            <input type="checkbox" id="entry" checked runat="server" />条目
            <input type="checkbox" id="onlyArchive" runat="server" />只查已归档
            <input type="checkbox" id="onlyNOArchive" runat="server" />只查未归档</div>
        <input type="button" id="Search" value="查找" runat="server" />
        <asp:Label ID="Js" runat="server" />
    </form>
</body>
</html>
