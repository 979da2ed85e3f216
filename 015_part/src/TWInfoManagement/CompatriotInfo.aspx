<%@ Page Language="C#" AutoEventWireup="true" Inherits="TWInfoManagement_CompatriotInfo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>台胞个人史料</title>
    <script type="text/javascript">
        // ?action=show&CID= shows a record (修改, 删除); ?CID= adds one under CID (0: the TW root mireMexTWInfoCid).
        function addFinish(cid) { alert("已新建"); location.href = "CompatriotInfo.aspx?action=show&CID=" + cid; }
        function updFinish() { alert("已修改"); }
        function delFinish() { alert("已删除"); if (window.opener) window.close(); }
        function setValue(name, value) {
            var els = document.getElementsByName(name);
            for (var i = 0; i < els.length; i++) {
                if (els[i].tagName == "SELECT") els[i].value = value; else if (els[i].value == value) els[i].checked = true;
            }
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <p>姓名 <input type="text" id="txt_subject" runat="server" /></p>
        <p>重要程度 <input type="radio" name="radio_emergency" value="普通" checked="checked" />普通
            <input type="radio" name="radio_emergency" value="重要" />重要</p>
        <p>日期 <input type="text" id="txt_fileDate" runat="server" /></p>
        <p>标签 <input type="text" id="txt_tag" runat="server" /></p>
        <p>作者 <input type="text" id="txt_author" runat="server" /></p>
        <p>地理 <input type="text" id="txt_geogID" runat="server" /></p>
        <p>主题词 <input type="text" id="txt_ZTC" runat="server" /></p>
        <p>分类号 <input type="text" id="txt_FLH" runat="server" /></p>
        <p>所属地区 <select name="sel_area"><option>台北</option><option>台中</option><option>高雄</option><option>其他</option></select></p>
        <p>移动电话 <input type="text" id="txt_MPNum" runat="server" /></p>
        <p>电子邮箱 <input type="text" id="txt_email" runat="server" /></p>
        <p>职业 <select name="sel_vocation"><option>工</option><option>商</option><option>学</option><option>其他</option></select></p>
        <p>原户籍 <select name="sel_lastCR"><option>台湾</option><option>大陆</option></select></p>
        <p>原住址 <input type="text" id="txt_lastAddress" runat="server" /></p>
        <p>现住址 <input type="text" id="txt_nowAddress" runat="server" /></p>
        <p>来佛年度 <input type="text" id="txt_comeFSDate" runat="server" /></p>
        <% if (Request.QueryString["action"] != "show") { %>
        <asp:Button ID="Button1" runat="server" Text="新建" OnClick="Add" />
        <% } else { %>
        <input type="button" id="but_updEntrance" runat="server" value="修改" onclick="document.getElementById('Button2').click();" />
        <asp:Button ID="Button2" runat="server" Text="保存" OnClick="Upd" style="display:none" />
        <asp:Button ID="Button3" runat="server" Text="删除" OnClick="Del" />
        <% } %>
    </form>
    <script type="text/javascript">
        setValue("radio_emergency", "<%= HttpUtility.JavaScriptStringEncode(emergency) %>");
        setValue("sel_area", "<%= HttpUtility.JavaScriptStringEncode(area) %>");
        setValue("sel_vocation", "<%= HttpUtility.JavaScriptStringEncode(vocation) %>");
        setValue("sel_lastCR", "<%= HttpUtility.JavaScriptStringEncode(lastCR) %>");
    </script>
</body>
</html>
