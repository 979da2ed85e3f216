<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_MisDataBase" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= HttpUtility.HtmlEncode(db_desc) %></title>
</head>
<body>
    <form id="form1" runat="server">
        <h4><%= HttpUtility.HtmlEncode(sv_desc) %> \ <%= HttpUtility.HtmlEncode(db_desc) %></h4>
        <asp:DataGrid id="category_info" runat="server" AutoGenerateColumns="false" ShowHeader="false" GridLines="None">
            <Columns>
                <asp:BoundColumn DataField="Subject" />
            </Columns>
        </asp:DataGrid>
    </form>
    <%-- Under RightPage.aspx's Server.Transfer Mono writes the action from the site's root (MisFrame/MisDataBase.aspx), which the
         browser takes against MisFrame/: the form posts back to the address shown, as ASP.NET writes it. --%>
    <script type="text/javascript">document.forms[0].action = location.href;</script>
</body>
</html>
