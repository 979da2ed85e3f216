<%@ Control Language="C#" AutoEventWireup="false" Inherits="QKSystem_InfoSet" %>
<script type="text/javascript">
    // 097's dialog posts this page's form again when it is saved.
    function fGhzw(url, w, h) {
        showModalDialog(url, window, "dialogWidth:" + w + "px;dialogHeight:" + h + "px");
    }
</script>
<table cellpadding="4">
    <tr>
        <td id="td1" runat="server">
            <div id="tr1" runat="server"><asp:HyperLink ID="HyperLink4" runat="server" Text="考勤设置" /></div>
            <div id="tr4" runat="server"><asp:HyperLink ID="HyperLink1" runat="server" Text="考勤记录修改" /></div>
        </td>
        <td>
            <div id="tr2" runat="server"><asp:HyperLink ID="HyperLink5" runat="server" Text="工作时间设置" /></div>
            <div id="tr3" runat="server"><asp:HyperLink ID="HyperLink6" runat="server" Text="工作时间安排" /></div>
            <div id="tr5" runat="server"><asp:HyperLink ID="HyperLink2" runat="server" Text="考勤汇总" /></div>
        </td>
    </tr>
</table>
