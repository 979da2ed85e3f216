<%@ Page Language="C#" AutoEventWireup="false" Inherits="PostManage" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>岗位管理</title>
    <script type="text/javascript">
        // A post is a name and the right bits (RightID) ticked below; a row clicked fills the form (ModifyRight sets the bits),
        // 修改 stores it (Ajax ModPost), 添加 and 删除 post the form.
        var orgColor = "", orgforeColor = "", ClickedRow = null;
        function Bits() { return document.getElementsByName("rbit"); }
        function getTotalRole() { var b = Bits(), t = 0; for (var i = 0; i < b.length; i++) if (b[i].checked) t += parseInt(b[i].value, 10); return t; }
        function ModifyRight(row) { var code = parseInt(row.getAttribute("RightID"), 10) || 0, b = Bits(); for (var i = 0; i < b.length; i++) b[i].checked = (code & parseInt(b[i].value, 10)) != 0; }
        function ClickRow(row) { if (ClickedRow && ClickedRow != row) { ClickedRow.style.backgroundColor = ""; ClickedRow.style.color = ""; } row.style.backgroundColor = "highlight"; row.style.color = "#ffffff"; }
        function ModPost() {
            var id = parseInt(document.getElementById("Post_ID").value, 10) || 0;
            if (id == 0) { alert("请先选择一个岗位"); return; }
            var r = PostManage.ModPost(document.getElementById("Post_Name").value, getTotalRole(), id, document.getElementById("Post_Desc").value);
            if (r.error) alert(r.error.Message); else location.href = location.href;
        }
    </script>
</head>
<body style="font-size:12px">
    <form id="postManage_frm" runat="server">
        <asp:DataGrid ID="Datagrid2" runat="server" AllowPaging="True" PageSize="10" AutoGenerateColumns="False" Width="100%">
            <Columns>
                <asp:BoundColumn DataField="Name" HeaderText="岗位" />
                <asp:BoundColumn DataField="Description" HeaderText="说明" />
                <asp:BoundColumn DataField="RightID" HeaderText="权限" />
            </Columns>
        </asp:DataGrid>
        岗位 <input type="text" id="Post_Name" runat="server" /> 说明 <input type="text" id="Post_Desc" runat="server" /><br />
        <label><input type="checkbox" name="rbit" value="4" />读取</label>
        <label><input type="checkbox" name="rbit" value="8" />修改</label>
        <label><input type="checkbox" name="rbit" value="32" />新建文件</label>
        <label><input type="checkbox" name="rbit" value="256" />新建目录</label>
        <label><input type="checkbox" name="rbit" value="512" />删除</label>
        <label><input type="checkbox" name="rbit" value="1024" />借阅</label>
        <label><input type="checkbox" name="rbit" value="2048" />管理</label>
        <label><input type="checkbox" name="rbit" value="8192" />附加属性读</label>
        <label><input type="checkbox" name="rbit" value="16384" />附加属性写</label><br />
        <input type="hidden" id="Post_ID" runat="server" value="0" />
        <input type="hidden" id="Post_RID" runat="server" value="0" />
        <input type="button" id="Button1" runat="server" value="添加" />
        <input type="button" value="修改" onclick="ModPost();" />
        <input type="button" id="Button2" runat="server" value="删除" />
    </form>
</body>
</html>
