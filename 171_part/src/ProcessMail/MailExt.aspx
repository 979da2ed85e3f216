<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailExt" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>附件</title>
    <script type="text/javascript">
        // The attachment dialogs (add, change, copy into files) open beside the list, which 刷新 reads again;
        // 存入邮箱: the mail as this batch has it copied into the user's box (309's SaveToMyInbox.aspx?CID=&BID=).
        function OpenDialog(url, w, h) { window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes"); }
        function SaveToMailBox() {
            var q = new URLSearchParams(location.search);
            OpenDialog("SaveToMyInbox.aspx?CID=" + encodeURIComponent(q.get("Cid")) + "&BID=" + encodeURIComponent(q.get("BatChID")), 410, 280);
        }
    </script>
</head>
<body style="margin: 4px; font-size: 12px">
    <form id="form1" runat="server">
        <table width="100%">
            <tr>
                <td rowspan="2"><asp:Image ID="SuffixPhoto" runat="server" /></td>
                <td><asp:Label ID="Subject" runat="server" Font-Bold="true" /> <asp:Label ID="Tag" runat="server" /></td>
                <td align="right">
                    <input type="button" id="AddAtt" runat="server" value="添加附件" />
                    <asp:HyperLink ID="MailToFile" runat="server" NavigateUrl="javascript:void(0)">存为文件</asp:HyperLink>
                    <asp:HyperLink ID="SaveToMailBox" runat="server" NavigateUrl="javascript:void(0)">存入邮箱</asp:HyperLink>
                    <asp:LinkButton ID="Submit" runat="server">刷新</asp:LinkButton>
                </td>
            </tr>
            <tr><td colspan="2">密级: <asp:Label ID="MJId" runat="server" /> 紧急程度: <asp:Label ID="MailEmy" runat="server" /> 日期: <asp:Label ID="FileDate" runat="server" /></td></tr>
        </table>
        <asp:DataGrid ID="File_Edit" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="100%">
            <Columns>
                <asp:TemplateColumn HeaderText="附件">
                    <ItemTemplate>
                        <asp:Image runat="server" ImageUrl='<%# GetICO(Eval("Suffix").ToString()) %>' />
                        <asp:HyperLink runat="server" Text='<%# Eval("Subject") %>' />
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:BoundColumn DataField="Size" HeaderText="大小" />
                <asp:TemplateColumn HeaderText="更换">
                    <ItemTemplate>
                        <asp:HyperLink runat="server" NavigateUrl="javascript:void(0)">更换</asp:HyperLink>
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="编辑">
                    <ItemTemplate>
                        <asp:HyperLink runat="server" NavigateUrl="javascript:void(0)">编辑</asp:HyperLink>
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:ButtonColumn CommandName="Delete" Text="删除" HeaderText="删除" />
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
