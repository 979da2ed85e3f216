<%@ Page Language="C#" AutoEventWireup="false" Inherits="blog_MyArticle_NoText" %>
<%-- The 全文 of 046's list (its MyArticle_NoText.aspx is the 标题): 088's and 259's 更多, 046's 全文. The same page class, each article with its text (159's GetFileText). --%>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>我的文章</title>
    <script type="text/javascript">
        function callDialog1(url, w, h) { window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes"); }
    </script>
</head>
<body style="font-size:12px">
<form id="Form1" runat="server">
    <asp:Label ID="NameText" runat="server" /> <asp:LinkButton ID="ReToBlog" runat="server">返回</asp:LinkButton>
    <h4><asp:Label ID="Cat_Name" runat="server" /></h4>
    <asp:HyperLink ID="NewFile" runat="server" NavigateUrl="#">发表文章</asp:HyperLink>
    <input type="button" id="Button1" runat="server" value="全文" /> <input type="button" id="Button2" runat="server" value="标题" />
    <asp:Label ID="PageNo_Text_1" runat="server" />
    <asp:DataList ID="DataListArt" runat="server">
        <ItemTemplate><%# Eval("HtmlSubject") %> <%# Eval("HtmlDate") %><div><%# new blog_ZoneMain().GetFileText(System.Convert.ToInt64(Eval("ID"))) %></div><%# GetExtLink(System.Convert.ToInt64(Eval("ID"))) %></ItemTemplate>
    </asp:DataList>
    <asp:Label ID="PageNo_Text_2" runat="server" />
    <span id="Span1" runat="server"></span>
</form>
</body>
</html>
