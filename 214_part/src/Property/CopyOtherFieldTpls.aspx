<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_CopyOtherFieldTpls" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>复制附加属性</title>
</head>
<body>
    <form id="Copy_OF" runat="server">
        <table width="100%">
            <tr>
                <td valign="top"><asp:ListBox ID="Mul_SelSrc" runat="server" Rows="15" /></td>
                <td><iframe id="iframeOF" name="iframeOF" runat="server" width="100%" height="300" frameborder="0"></iframe></td>
            </tr>
        </table>
        <input type="button" id="butSubmit" runat="server" value="确定"
            onclick="window.returnValue = document.getElementById('Mul_SelSrc').value; window.close()" />
    </form>
</body>
</html>
