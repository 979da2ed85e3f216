<%@ Page Language="C#" Inherits="MailViewRpt2" AutoEventWireup="false" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>流程邮件处理单</title>
<style>.TAB { border-collapse: collapse; font-size: 12px; }</style></head>
<body id="mBody" runat="server">
    <form id="frmrpt" runat="server">
        <input type="hidden" id="PkFcon" runat="server" />
        每页行数: <input type="text" id="PkRowt" runat="server" size="3" /> <input type="submit" value="刷新" />
        <table id="sTab" runat="server" class="TAB" border="1" cellpadding="0" cellspacing="0" width="640" align="center">
            <tr><td colspan="9" align="center"><h3><asp:Label ID="LabSubject" runat="server" /></h3></td></tr>
            <tr><td>文号</td><td colspan="2"><asp:Label ID="Labfileno" runat="server" /></td><td>编号</td><td><asp:Label ID="LabTag" runat="server" /></td>
                <td>密级</td><td><asp:Label ID="LabMj" runat="server" /></td><td>紧急程度</td><td><asp:Label ID="LabEmergency" runat="server" /></td></tr>
            <tr><td>日期</td><td colspan="2"><asp:Label ID="LabFileDate1" runat="server" /></td><td>页数</td><td><asp:Label ID="LabPages" runat="server" /></td>
                <td>位置</td><td colspan="3"><asp:Label ID="LabPath" runat="server" /></td></tr>
        </table>
        <table id="endTab" runat="server" width="640" align="center">
            <tr id="endRow1" runat="server"><td colspan="9">收文日期: <asp:Label ID="LabFileDate2" runat="server" /></td></tr>
            <tr id="endRow2" runat="server"><td colspan="9">&nbsp;</td></tr>
            <tr id="endRow3" runat="server"><td colspan="9" align="right">打印日期: <asp:Label ID="LabFileDate3" runat="server" /></td></tr>
        </table>
    </form>
</body>
</html>
