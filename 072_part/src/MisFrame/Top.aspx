<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_Top" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <script type="text/javascript">
        // The module links open in a window of their own, in the working server and database.
        function place() {
            return "SV=" + encodeURIComponent(document.getElementById("SV").value) + "&DB=" + encodeURIComponent(document.getElementById("DB").value);
        }
        function popWin(link) {
            var pages = { PMail_mireMex: "../ProcessMail/MailBox.aspx?CkId=1&", InfoSearch: "../Search/Default.aspx?", ClientManager: "../Client_Management/CMSearch.aspx?" };
            window.open(pages[link.id] + place());
        }
        function openForum() {
            window.open("../Forum/Forum_Main.aspx?" + place());
        }
        function openCommune() {
            window.open("../Chat/Default.aspx?" + place() + "&CID=0");
        }
    </script>
    <%= RefreshTimeScript %>
</head>
<body style="margin:0">
    <form id="TopForm" runat="server">
        <table width="100%" cellpadding="0" cellspacing="0">
            <tr>
                <td width="<%= navigatorWidth %>"><b><asp:Label ID="SYS_NAME" runat="server" /></b></td>
                <td>
                    <input type="button" id="UserCName" runat="server" />
                    <asp:Label ID="_Date" runat="server" />
                </td>
            </tr>
            <tr>
                <td colspan="2">
                    <asp:HyperLink ID="InfoSearch" runat="server" href="#">信息检索</asp:HyperLink>
                    <asp:HyperLink ID="PMail_mireMex" runat="server" href="#" />
                    <asp:HyperLink ID="_Forum" runat="server" href="#" />
                    <asp:HyperLink ID="Commune" runat="server" href="#">&nbsp;\ &nbsp;同事录</asp:HyperLink>
                    <asp:HyperLink ID="ClientManager" runat="server" href="#" />
                    <asp:HyperLink ID="BankCard" runat="server" />
                    <asp:HyperLink ID="GDBJ" runat="server" />
                    <asp:HyperLink ID="Help" runat="server" href="#" />
                    &nbsp;\ &nbsp;<a href="#" onclick="window.open('InfoPassword.aspx', 'InfoPassword', 'width=360,height=240'); return false;">修改密码</a>
                    &nbsp;\ &nbsp;<asp:LinkButton ID="_Exit" runat="server">退出</asp:LinkButton>
                </td>
            </tr>
        </table>
        <input type="hidden" id="SV" runat="server" />
        <input type="hidden" id="DB" runat="server" />
        <input type="hidden" id="CID" runat="server" />
        <input type="hidden" id="CIDs" runat="server" />
        <input type="hidden" id="nsv" runat="server" />
        <input type="hidden" id="ndb" runat="server" />
        <input type="hidden" id="ipcid" runat="server" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
