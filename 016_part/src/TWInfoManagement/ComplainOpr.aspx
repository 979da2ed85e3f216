<%@ Page Language="C#" AutoEventWireup="true" Inherits="TWInfoManagement_ComplainOpr" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>投诉案件</title>
    <script type="text/javascript">
        // ?type=Register&action=RegisterS&CID= registers a case (CID 0: the TW root mireMexTWInfoTid), then it is approved
        // (type=ExaApp, action ExaAppS) and handled (type=Transact, action TransactS); the E actions show a step to change.
        function go(type, action, cid) { location.href = "ComplainOpr.aspx?type=" + type + "&action=" + action + "&CID=" + cid; }
        function registerFinish(cid) { alert("已登记"); go("ExaApp", "ExaAppS", cid); }
        function ExaAppFinish(cid) { alert("已审批"); go("Transact", "TransactS", cid); }
        function TransactFinish(cid) { alert("已办理"); go("Transact", "TransactE", cid); }
        function RupdFinish() { alert("已修改"); }
        function EupdFinish() { alert("已修改"); }
        function TupdFinish() { alert("已修改"); }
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
        <div style="display:<%= Request.QueryString["type"] == "Register" ? "" : "none" %>">
            <p>案件名称 <input type="text" id="txt_subject" runat="server" /></p>
            <p>地理 <input type="text" id="txt_GeogID" runat="server" /> 登记人 <input type="text" id="txt_author" runat="server" /></p>
            <p>案件号 <input type="text" id="txt_FLH" runat="server" /> 主题词 <input type="text" id="txt_ZTC" runat="server" /> 日期 <input type="text" id="txt_fileDate" runat="server" /></p>
            <p>所属地区 <select name="sel_area"><option>台北</option><option>台中</option><option>高雄</option><option>其他</option></select>
               <input type="radio" name="radio_TSorTB" value="台商" checked="checked" />台商 <input type="radio" name="radio_TSorTB" value="台胞" />台胞</p>
            <p>案件来源 <select name="sel_caseSource"><option>来信</option><option>来访</option><option>来电</option></select>
               案件种类 <select name="sel_caseKind"><option>涉诉案件</option><option>非涉诉案件</option><option>排忧解难</option></select>
               案件性质 <select name="sel_caseProperty"><option>民事案件</option><option>刑事案件</option><option>行政案件</option><option>仲裁案件</option><option>其它案件</option></select></p>
            <p>案件来由 <textarea id="ta_caseCause" runat="server"></textarea></p>
            <% if (Request.QueryString["action"] == "RegisterS") { %>
            <asp:Button ID="Button1" runat="server" Text="登记" OnClick="Register" />
            <% } else { %>
            <input type="button" id="but_RUpdEntrance" runat="server" value="修改" onclick="document.getElementById('Button2').click();" />
            <asp:Button ID="Button2" runat="server" Text="保存" OnClick="RUpd" style="display:none" />
            <asp:Button ID="Button4" runat="server" Text="删除" OnClick="Del" />
            <% } %>
        </div>
        <div style="display:<%= Request.QueryString["type"] == "ExaApp" ? "" : "none" %>">
            <p>领导办理批示 <textarea id="ta_leaderBPS" runat="server"></textarea></p>
            <% if (Request.QueryString["action"] == "ExaAppS") { %>
            <asp:Button ID="Button5" runat="server" Text="审批" OnClick="ExaApp" />
            <% } else { %>
            <input type="button" id="but_EUpdEntrance" runat="server" value="修改" onclick="document.getElementById('Button6').click();" />
            <asp:Button ID="Button6" runat="server" Text="保存" OnClick="EUpd" style="display:none" />
            <% } %>
        </div>
        <div style="display:<%= Request.QueryString["type"] == "Transact" ? "" : "none" %>">
            <p>处理过程 <textarea id="ta_transactProcess" runat="server"></textarea></p>
            <p>处理结果 <textarea id="ta_transactResult" runat="server"></textarea></p>
            <p>领导结案批示 <textarea id="ta_leaderJPS" runat="server"></textarea></p>
            <p><input type="radio" name="radio_caseClose" value="已结案" />已结案 <input type="radio" name="radio_caseClose" value="未结案" checked="checked" />未结案
               结案日期 <input type="text" id="txt_caseCloseDate" runat="server" /></p>
            <% if (Request.QueryString["action"] == "TransactS") { %>
            <asp:Button ID="Button7" runat="server" Text="办理" OnClick="Transact" />
            <% } else { %>
            <input type="button" id="but_TUpdEntrance" runat="server" value="修改" onclick="document.getElementById('Button8').click();" />
            <asp:Button ID="Button8" runat="server" Text="保存" OnClick="TUpd" style="display:none" />
            <% } %>
        </div>
    </form>
    <script type="text/javascript">
        setValue("sel_area", "<%= HttpUtility.JavaScriptStringEncode(area) %>");
        setValue("radio_TSorTB", "<%= HttpUtility.JavaScriptStringEncode(TSorTB) %>");
        setValue("sel_caseSource", "<%= HttpUtility.JavaScriptStringEncode(caseSource) %>");
        setValue("sel_caseKind", "<%= HttpUtility.JavaScriptStringEncode(caseKind) %>");
        setValue("sel_caseProperty", "<%= HttpUtility.JavaScriptStringEncode(caseProperty) %>");
        setValue("radio_caseClose", "<%= HttpUtility.JavaScriptStringEncode(caseClose) %>");
    </script>
</body>
</html>
