<%@ Page Language="C#" AutoEventWireup="true" Inherits="TWInfoManagement_investmentOpr" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>投资</title>
</head>
<body>
    <%-- ?CID=&action=add a new investment of enterprise entry CID; ?CID=&ID=&action=upd investment ID shown, 修改, 删除. --%>
    <form id="form1" runat="server">
        <input type="hidden" id="hid_Seq" runat="server" />
        <p>投资项目 <input type="text" id="txt_TzXM" runat="server" /></p>
        <p>投资日期 <input type="text" id="txt_TzDate" runat="server" /></p>
        <p>单位 <select id="sel_TzDW" runat="server"><option>万元</option><option>万美元</option></select></p>
        <p>金额1 <input type="text" id="txt_TzJe1" runat="server" value="0" /> 金额2 <input type="text" id="txt_TzJe2" runat="server" value="0" />
           金额3 <input type="text" id="txt_TzJe3" runat="server" value="0" /> 金额4 <input type="text" id="txt_TzJe4" runat="server" value="0" /></p>
        <p>说明 <textarea id="txt_desc" runat="server"></textarea></p>
        <% if (Request.QueryString["action"] != "upd") { %>
        <asp:Button ID="Button1" runat="server" Text="新增" OnClick="Add" />
        <% } else { %>
        <input type="button" id="but_updEntrance" runat="server" value="修改" onclick="document.getElementById('Button2').click();" />
        <asp:Button ID="Button2" runat="server" Text="保存" OnClick="Upd" style="display:none" />
        <asp:Button ID="Button3" runat="server" Text="删除" OnClick="Del" />
        <% } %>
    </form>
</body>
</html>
