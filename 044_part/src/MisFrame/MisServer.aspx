<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_MisServer" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= HttpUtility.HtmlEncode(sv_desc) %></title>
</head>
<body>
    <form id="form1" runat="server">
        <input type="hidden" id="AddFlag" runat="server" />
        <asp:DataGrid id="database_info" runat="server" AutoGenerateColumns="false" ShowHeader="false">
            <Columns>
                <asp:BoundColumn DataField="DataBaseName" />
            </Columns>
        </asp:DataGrid>
    </form>
    <%-- Under RightPage.aspx's Server.Transfer Mono writes the action from the site's root (MisFrame/MisServer.aspx), which the
         browser takes against MisFrame/: the form posts back to the address shown, as ASP.NET writes it. --%>
    <script type="text/javascript">document.forms[0].action = location.href;</script>
</body>
</html>
