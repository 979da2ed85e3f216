<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_ProName" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>字段名称</title>
    <base target="_self" />
</head>
<body style="font-size: 12px">
    <form id="FrmProN" runat="server">
        <table><tr>
            <td valign="top"><asp:Table ID="tTab" runat="server" /></td>
            <td valign="top"><asp:Table ID="tTab2" runat="server" /></td>
        </tr></table>
        <asp:RadioButton ID="Rb1" runat="server" GroupName="Rb" Text="本层" Checked="true" />
        <asp:RadioButton ID="Rb2" runat="server" GroupName="Rb" Text="本层及下层" />
        <asp:RadioButton ID="Rb3" runat="server" GroupName="Rb" Text="还原本层" />
        <asp:RadioButton ID="Rb4" runat="server" GroupName="Rb" Text="全部还原" />
        <br />
        <asp:Button ID="butSubmit" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
