<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_mireMexCardsTest" %>
<%@ Register Src="~/Property/PropertyTest.ascx" TagPrefix="uc" TagName="PropertyTest" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>属性</title>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="hidden" id="PutCID" runat="server" />
        <input type="hidden" id="IsTV" runat="server" />
        <uc:PropertyTest ID="MyProCard" runat="server" />
    </form>
    <% if (newCID > 0) { %><a href="card_mudy.aspx?CID=<%= newCID %>" target="_blank">显示方式</a><% } %>
</body>
</html>
