<%@ Page Language="C#" AutoEventWireup="false" Inherits="Forum_SubMain" %>
<%@ Register Src="~/Forum/Forum_Head.ascx" TagPrefix="uc" TagName="Head" %>
<%@ Register Src="~/Forum/Forum_Foot.ascx" TagPrefix="uc" TagName="Foot" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><%= subject %></title></head>
<body style="font-size:12px">
<form id="Form1" runat="server">
    <uc:Head ID="Forum_Head1" runat="server" />
    <b><%= subject %></b> <%= Description %> <%= LinkToNewFile() %>
    <asp:DataList ID="Forum_DataList" runat="server">
        <ItemTemplate>
            <a href="Forum_Subject.aspx?SV=<%= ClsPub.SV %>&DB=<%= ClsPub.DB %>&CID=<%# Eval("ID") %>"><%# Eval("subject") %></a>
            <%# Eval("Author") %> <%# Eval("FileDate") %> <%# FlieList(System.Convert.ToInt64(Eval("ID"))) %>
        </ItemTemplate>
    </asp:DataList>
    <asp:Label ID="PageMeg" runat="server" /> <asp:Label ID="pageText" runat="server" />
    <uc:Foot ID="Forum_Foot1" runat="server" />
</form>
</body>
</html>
