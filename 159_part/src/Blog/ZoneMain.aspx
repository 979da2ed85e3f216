<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="blog_ZoneMain" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>交流区</title>
    <script type="text/javascript">
        function AttachSubmit() { EditSave(); }
    </script>
</head>
<body style="font-size:12px">
<form id="Form1" runat="server">
    <asp:LinkButton ID="ReToBlog" runat="server" /> <asp:Label ID="Cat_Name" runat="server" />
    <h4><asp:Label ID="Subject" runat="server" /> <asp:Label ID="FileDate" runat="server" /></h4>
    <asp:Label ID="Cat_Text" runat="server" />
    <asp:DataList ID="DataList_Att" runat="server">
        <ItemTemplate><%# Eval("Author") %> <%# Eval("Time") %><br /><%# Cstring(System.Convert.ToInt64(Eval("ID"))) %></ItemTemplate>
    </asp:DataList>
    第<asp:Label ID="PageID" runat="server" />页 <asp:HyperLink ID="LnkPrev" runat="server">上一页</asp:HyperLink> <asp:HyperLink ID="LnkNext" runat="server">下一页</asp:HyperLink>
    <input type="hidden" id="Hidden1" runat="server" /> <input type="hidden" id="Hidden2" runat="server" />
    <uc:EditControl ID="EditControl1" runat="server" />
    <input type="checkbox" id="Checkbox1" runat="server" />隐藏身份 <input type="button" id="Button1" runat="server" value="发表" />
    <span id="Span1" runat="server"></span>
</form>
</body>
</html>
