<%@ Page Language="C#" AutoEventWireup="true" Inherits="TWInfoManagement_EnterpriseInfo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>台资企业</title>
    <script type="text/javascript">
        // ?action=show&CID= shows a record (修改, 删除); ?CID= adds one under CID (0: the TW root mireMexTWInfoEid).
        function addFinish(cid) { alert("已新建"); location.href = "EnterpriseInfo.aspx?action=show&CID=" + cid; }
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
        <p>企业名称 <input type="text" id="txt_subject" runat="server" /></p>
        <p>日期 <input type="text" id="txt_fileDate" runat="server" /></p>
        <p>主题词 <input type="text" id="txt_ZTC" runat="server" /></p>
        <p>文件号 <input type="text" id="txt_FLH" runat="server" /></p>
        <p>作者 <input type="text" id="txt_author" runat="server" /></p>
        <p>所属地区 <select name="sel_area"><option>台北</option><option>台中</option><option>高雄</option><option>其他</option></select></p>
        <p>移动电话 <input type="text" id="txt_MPNum" runat="server" /></p>
        <p>邮政编码 <input type="text" id="txt_postCode" runat="server" /></p>
        <p>台商姓名 <input type="text" id="txt_tsName" runat="server" /></p>
        <p>台商职务 <input type="text" id="txt_tsFunction" runat="server" /></p>
        <p>台商电话 <input type="text" id="txt_tsPhoneNum" runat="server" /></p>
        <p>台企性质 <select name="sel_enterpriseProperty"><option>独资</option><option>合资</option><option>合作</option></select></p>
        <p>产业类型 <select name="sel_businessType"><option>工业</option><option>农业</option><option>服务业</option></select></p>
        <p>投资规模 <select name="sel_investmentScale"><option>大型</option><option>中型</option><option>小型</option></select></p>
        <p>经营方式 <select id="sel_runMode" runat="server"><option>自营</option><option>代理</option></select></p>
        <p>注册资金 <input type="text" id="txt_registerFund" runat="server" /></p>
        <p>主要产品 <input type="text" id="txt_mainProduct" runat="server" /></p>
        <p>是否投产 <input type="radio" name="radio_intoOperation" value="是" checked="checked" />是 <input type="radio" name="radio_intoOperation" value="否" />否</p>
        <p>投产日期 <input type="text" id="txt_operationDate" runat="server" /></p>
        <p>用工人数 <input type="text" id="txt_workersNum" runat="server" /></p>
        <p>是否会员 <input type="radio" name="radio_anAssociator" value="是" />是 <input type="radio" name="radio_anAssociator" value="否" checked="checked" />否</p>
        <% if (Request.QueryString["action"] != "show") { %>
        <asp:Button ID="Button1" runat="server" Text="新建" OnClick="Add" />
        <% } else { %>
        <input type="button" id="but_updEntrance" runat="server" value="修改" onclick="document.getElementById('Button2').click();" />
        <asp:Button ID="Button2" runat="server" Text="保存" OnClick="Upd" style="display:none" />
        <asp:Button ID="Button3" runat="server" Text="删除" OnClick="Del" />
        <% } %>
    </form>
    <script type="text/javascript">
        setValue("sel_area", "<%= HttpUtility.JavaScriptStringEncode(area) %>");
        setValue("sel_enterpriseProperty", "<%= HttpUtility.JavaScriptStringEncode(enterpriseProperty) %>");
        setValue("sel_businessType", "<%= HttpUtility.JavaScriptStringEncode(businessType) %>");
        setValue("sel_investmentScale", "<%= HttpUtility.JavaScriptStringEncode(investmentScale) %>");
        setValue("sel_runMode", "<%= HttpUtility.JavaScriptStringEncode(runMode) %>");
        setValue("radio_intoOperation", "<%= HttpUtility.JavaScriptStringEncode(intoOperation) %>");
        setValue("radio_anAssociator", "<%= HttpUtility.JavaScriptStringEncode(anAssociator) %>");
    </script>
</body>
</html>
