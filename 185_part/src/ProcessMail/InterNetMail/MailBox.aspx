<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_InterNetMail_MailBox" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Internet 邮箱</title>
    <script type="text/javascript">
        // 移动/复制: shows the two buttons that file the ticked mails into the user's inbox (g<uid>).
        function copy() { document.getElementById("MoveOrCopy").style.display = ""; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="MailBox" runat="server" /> <asp:Label ID="Meg" runat="server" />
        <div>
            <asp:HyperLink ID="HyperLinkNew" runat="server" NavigateUrl="NewMail.aspx">写邮件</asp:HyperLink>
            <asp:LinkButton ID="LinkButtonSubtim" runat="server">收邮件</asp:LinkButton>
            <asp:LinkButton ID="LinkButtonDele" runat="server">删除</asp:LinkButton>
            <asp:HyperLink ID="HyperLinkMoveOrCopy" runat="server" NavigateUrl="#">移动/复制</asp:HyperLink>
            <span id="MoveOrCopy" style="display:none"><asp:LinkButton ID="Move" runat="server">移到收件箱</asp:LinkButton>
                <asp:LinkButton ID="Copy" runat="server">复制到收件箱</asp:LinkButton></span>
            <asp:LinkButton ID="LinkButtonSet" runat="server">设置</asp:LinkButton>
        </div>
        <asp:DataList ID="DataList1" runat="server" Width="100%">
            <ItemTemplate>
                <%# ChickBox(Eval("ID").ToString()) %><%# NewIcon(Convert.ToBoolean(Eval("IsNew"))) %>
                <%# SubStr(Eval("Subject"), Eval("ID").ToString()) %>
                <%# FromMail(Eval("FromMail").ToString()) %> <%# FormatDate(Convert.ToDateTime(Eval("Date"))) %>
                附件 <%# Eval("AttCount") %> <%# re(Eval("FromMail").ToString()) %>
            </ItemTemplate>
        </asp:DataList>
        <asp:LinkButton ID="LnkPrev" runat="server">上一页</asp:LinkButton> 第<asp:Label ID="PageID" runat="server" />页
        <asp:LinkButton ID="LnkNext" runat="server">下一页</asp:LinkButton>
    </form>
</body>
</html>
