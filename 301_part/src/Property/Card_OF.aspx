<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_OF" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>附加属性</title>
    <base target="_self" />
    <script type="text/javascript">
        // The script the code registers for a date box ($(...).datepicker()): jQuery UI is not in the
        // site, so the box takes a typed date.
        function $(a) { if (typeof a == "function") return a(); return { datepicker: function () { } }; }
        function post(tType) { document.getElementById("tType").value = tType; document.getElementById("FormOF").submit(); }
        function Save() { post("Save"); }
        // 214's template dialog shows another template's fields here.
        function setSubmit(id) { var c = document.getElementById("CID"); c.name = "CID"; c.value = id; post(""); }
        // The fields of template id copied into this entry (217's 附加属性套用).
        function CopyOf(id) { document.getElementById("FromID").value = id; post("CopyOf"); }
        // 授权: who may read or write field seq.
        function SetRight(seq) {
            var cid = (/[?&]CID=(\d+)/i.exec(location.search) || [0, 0])[1];
            showModalDialog("card_of_setright.aspx?CID=" + cid + "&Sequence=" + seq, window, "dialogWidth:520px;dialogHeight:420px");
        }
        function ShowWbxz(box, items) { var v = prompt(items, box.value); if (v != null) box.value = v; }
        function TestIsDate2(box) {
            if (box.value != "" && isNaN(Date.parse(box.value.replace(/-/g, "/")))) { alert("日期格式不对"); box.value = ""; }
        }
    </script>
</head>
<body style="margin: 0">
    <form id="FormOF" runat="server">
        <input type="hidden" id="FirstName" runat="server" value="OFM_" />
        <input type="hidden" id="tType" name="tType" />
        <input type="hidden" id="FromID" name="FromID" />
        <input type="hidden" id="CID" />
        <asp:Table ID="Table1" runat="server" Width="100%" />
        <input type="button" value="保存" onclick="Save()" />
    </form>
    <script type="text/javascript">
        // A field the user has no right on (lang 0) is shown only.
        var f = document.querySelectorAll("#Table1 [lang='0']");
        for (var i = 0; i < f.length; i++) f[i].disabled = true;
    </script>
</body>
</html>
