<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_InterNetMailBox" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Internet 邮箱</title>
    <script type="text/javascript">
        // The page's start scripts click its own buttons: 收件箱, a mail (MID), the settings.
        function ClickSubtim() { document.getElementById("LinkButtonSubtim").click(); }
        function ClickView() { document.getElementById("LinkButtonViewMail").click(); }
        function ClickSet() { document.getElementById("LinkButtonSet").click(); }
        function Dele() { if (confirm("你真的要删除吗?")) document.getElementById("LinkButtonDele").click(); }
        function MoveOrCopy() { Div_YOrN.style.display = ""; }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:Label ID="Cat_Name" runat="server" /> <asp:Label ID="MailBox" runat="server" />
        <div>
            <asp:HyperLink ID="HyperLinkNew" runat="server" NavigateUrl="InterNetMail/MailFrame.aspx?Type=NewMail" Target="_blank">写邮件</asp:HyperLink>
            <asp:LinkButton ID="LinkButtonSubtim" runat="server">收件箱</asp:LinkButton>
            <asp:HyperLink ID="HyperLinkDele" runat="server" NavigateUrl="#">删除</asp:HyperLink>
            <asp:LinkButton ID="LinkButtonDele" runat="server" style="display:none" />
            <asp:HyperLink ID="HyperLinkMoveOrCopy" runat="server" NavigateUrl="#">移动/复制</asp:HyperLink>
            <asp:LinkButton ID="LinkButtonSet" runat="server">设置</asp:LinkButton>
            <asp:LinkButton ID="LinkButtonViewMail" runat="server" style="display:none" />
            <asp:HyperLink ID="HyperLinkGoTo" runat="server">收件箱目录</asp:HyperLink>
            <asp:HyperLink ID="HyperLinkReturn" runat="server">返回</asp:HyperLink>
        </div>
        <div id="Div_YOrN" runat="server" style="display:none">
            <asp:Button ID="LinkButtonMove" runat="server" Text="移动" /> <asp:Button ID="LinkButtonCopy" runat="server" Text="复制" />
            <asp:Button ID="HyperLinkC" runat="server" Text="取消" />
        </div>
        <div id="Div_W" runat="server" style="display:none">正在连接邮件服务器...</div>
        <div id="Div_Set" runat="server" style="display:none">
            POP3 <input type="text" id="POPSer" runat="server" /> SMTP <input type="text" id="SMTPSer" runat="server" />
            地址 <input type="text" id="MailAdd" runat="server" /> 用户名 <input type="text" id="MailUser" runat="server" />
            密码 <input type="password" id="MailPsw" name="MailPsw" />
            每页 <select id="SelectM" runat="server"><option>10</option><option>15</option><option>20</option></select>
            <input type="checkbox" id="CheckboxAuto" runat="server" />自动
            <asp:Button ID="SetMail" runat="server" Text="确定" /> <input type="button" id="ButtonC" runat="server" value="取消" />
        </div>
        <div id="MailList" runat="server">
            <asp:Label ID="Meg" runat="server" />
            <asp:DataList ID="DataList1" runat="server" Width="100%">
                <ItemTemplate>
                    <%# ChickBox(Eval("MID").ToString()) %><%# NewIcon(Convert.ToBoolean(Eval("IsNew"))) %>
                    <%# SubStr(Eval("Subject").ToString(), Eval("MID").ToString()) %>
                    <%# FromMail(Eval("FromMail").ToString()) %> <%# FormatDate(Convert.ToDateTime(Eval("Date"))) %>
                    附件 <%# Eval("AttCount") %> <%# re(Eval("FromMail").ToString()) %>
                </ItemTemplate>
            </asp:DataList>
            <asp:LinkButton ID="LnkPrev" runat="server">上一页</asp:LinkButton> 第<asp:Label ID="PageID" runat="server" />页
            <asp:LinkButton ID="LnkNext" runat="server">下一页</asp:LinkButton>
        </div>
        <div id="Div_MailText" runat="server" style="display:none">
            <h3><asp:Label ID="LabelSubject" runat="server" /></h3>
            <div><asp:Label ID="LabelForm" runat="server" /> &lt;<asp:Label ID="LabelFormMail" runat="server" />&gt; <asp:Label ID="LabelDate" runat="server" /></div>
            <asp:Label ID="LabelText" runat="server" />
            <asp:Button ID="ButtonMailre" runat="server" Text="返回列表" />
        </div>
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
