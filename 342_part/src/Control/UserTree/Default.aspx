<%@ Page Language="C#" AutoEventWireup="false" Inherits="Control_UserTree_Default" %>
<%@ Register Src="~/Control/UserTree/UserTree.ascx" TagPrefix="uc" TagName="UserTree" %>
<%@ Register Src="~/Control/UserTree/UserGTree.ascx" TagPrefix="uc" TagName="UserGTree" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>用户树</title>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <table width="100%">
            <tr>
                <td valign="top" width="33%"><uc:UserGTree ID="UserGTree1" runat="server" /></td>
                <td valign="top" width="33%"><uc:UserGTree ID="UserGTree2" runat="server" /></td>
                <td valign="top"><uc:UserTree ID="UserTree1" runat="server" /></td>
            </tr>
        </table>
    </form>
</body>
</html>
