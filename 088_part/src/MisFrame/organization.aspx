<%@ Page Language="C#" AutoEventWireup="false" Inherits="organization" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>组织</title>
    <script type="text/javascript">
        // 编辑 opens the introduction in 125's editor (HtmlFile.aspx), which submits this form again after its save.
        function callDialog1(url, w, h) {
            window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes");
        }
    </script>
</head>
<body style="font-size:12px">
<form id="Form1" runat="server">
    <asp:Label ID="Patch" runat="server" />
    <h3><asp:Label ID="Cat_Name" runat="server" /></h3>
    <div id="defaultDesc" runat="server"><%= Description %></div> <%= linK %>
    <h4>成员</h4>
    <asp:DataList ID="DataList2" runat="server">
        <ItemTemplate><%# Eval("UserCName") %> (<%# Eval("UserName") %>)</ItemTemplate>
    </asp:DataList>
    <h4><%= categoryN1 %> (<%= Gcount1 %>) <%= Gmore1 %></h4>
    <asp:DataList ID="DataList1" runat="server">
        <ItemTemplate><%# StrSub(Eval("Subject").ToString(), Eval("ID").ToString()) %> <%# DateShort(System.Convert.ToDateTime(Eval("FileDate"))) %> <%# Isnew(System.Convert.ToDateTime(Eval("FileDate"))) %></ItemTemplate>
    </asp:DataList>
    <h4><%= categoryN2 %> (<%= Gcount2 %>) <%= Gmore2 %></h4>
    <asp:DataList ID="DataList3" runat="server">
        <ItemTemplate><%# StrSub(Eval("Subject").ToString(), Eval("ID").ToString()) %> <%# DateShort(System.Convert.ToDateTime(Eval("FileDate"))) %></ItemTemplate>
    </asp:DataList>
    <h4>流程邮件 (<%= Mcount %><%= MWcount %>) <%= Mmore %></h4>
    <asp:DataList ID="DataList4" runat="server">
        <ItemTemplate><%# StrSubMail(Eval("description").ToString(), Eval("CID").ToString(), Eval("Batch").ToString(), Eval("Sequence").ToString()) %> <%# ItemState(System.Convert.ToDateTime(Eval("MailToTime")), Eval("ProcessState").ToString()) %></ItemTemplate>
    </asp:DataList>
    <input type="hidden" id="AddFlag" runat="server" />
</form>
</body>
</html>
