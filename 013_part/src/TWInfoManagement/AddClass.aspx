<%@ Page Language="C#" AutoEventWireup="true" Inherits="TWInfoManagement_AddClass" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>类型</title>
    <script type="text/javascript">
        // ?action=show&CID= shows a category (修改, 删除); ?CID=&Type=&kind= adds one under CID (0: the Type's TW root).
        function pageClose() { alert("已新建"); if (window.opener) window.close(); }
        function updFinish() { alert("已修改"); }
        function delFinish() { alert("已删除"); if (window.opener) window.close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <p>名称 <input type="text" id="txt_subject" runat="server" /></p>
        <p>标签 <input type="text" id="txt_tag" runat="server" /></p>
        <p>描述 <input type="text" id="txt_desc" runat="server" /></p>
        <% if (Request.QueryString["action"] != "show") { %>
        <asp:Button ID="Button1" runat="server" Text="新建" OnClick="Add" />
        <% } else { %>
        <input type="button" id="but_updEntrance" runat="server" value="修改" onclick="document.getElementById('Button2').click();" />
        <asp:Button ID="Button2" runat="server" Text="保存" OnClick="Upd" style="display:none" />
        <asp:Button ID="Button3" runat="server" Text="删除" OnClick="Del" />
        <% } %>
    </form>
</body>
</html>
