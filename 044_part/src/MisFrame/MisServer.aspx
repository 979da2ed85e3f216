<%@ Page Language="C#" AutoEventWireup="false" Inherits="MisFrame_MisServer" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= HttpUtility.HtmlEncode(sv_desc) %></title>
</head>
<body>
    <%-- Mono's DataGrid does not read back the view state of a grid whose GridLines were set in code (Page_Load sets
         them), so the grid keeps none: each re-post of the page (284's 移动, 053's 修改描述, which resubmit the right frame)
         comes with AddFlag 1, set below, and the page binds the grid again in its AddFlag branch. --%>
    <form id="form1" runat="server">
        <input type="hidden" id="AddFlag" runat="server" />
        <asp:DataGrid id="database_info" runat="server" EnableViewState="false" AutoGenerateColumns="false" ShowHeader="false">
            <Columns>
                <asp:BoundColumn DataField="DataBaseName" />
            </Columns>
        </asp:DataGrid>
    </form>
    <%-- Under RightPage.aspx's Server.Transfer Mono writes the action from the site's root (MisFrame/MisServer.aspx), which the
         browser takes against MisFrame/: the form posts back to the address shown, as ASP.NET writes it. --%>
    <script type="text/javascript">document.forms[0].action = location.href; document.getElementById("AddFlag").value = 1;</script>
</body>
</html>
