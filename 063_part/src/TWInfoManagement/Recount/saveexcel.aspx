<%@ Page Language="C#" AutoEventWireup="false" ValidateRequest="false" Inherits="TWInfoManagement_Recount_SaveExcel" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>保存统计表</title>
    <script type="text/javascript">
        // The table in TextArea1 goes out as an Excel file (导出), or is kept as an .xls entry of the folder picked under the TW root mireMexTWInfoRid (Ajax SaveFile).
        function save() {
            var name = document.getElementById("Subject").value;
            if (name == "") { alert("请填写名称！"); return; }
            var sel = document.getElementById("Select1");
            var r = TWInfoManagement_Recount_SaveExcel.SaveFile(name, document.getElementById("TextArea1").value, parseInt(sel.value, 10));
            alert(r.error ? r.error.Message : "已保存");
        }
    </script>
</head>
<body>
    <form id="AjaxFileList" runat="server">
        <textarea id="TextArea1" runat="server" cols="80" rows="10"></textarea>
        <p>名称 <input type="text" id="Subject" /> 保存到 <select id="Select1" runat="server"></select>
            <input type="button" value="保存" onclick="save()" />
            <asp:Button ID="Button1" runat="server" Text="导出Excel" /></p>
    </form>
</body>
</html>
