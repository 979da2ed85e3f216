<%@ Page Language="C#" AutoEventWireup="false" Inherits="UserManager_UserFind2" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>查找用户</title>
    <script type="text/javascript">
        // The users found (GetUser's rows) by the key, department and title; a row clicked is the one picked, 确定 gives it
        // back (Uid, CName, BM, ZW, Phone) as the dialog's returnValue.
        var selected = null;
        function MVItem(tr) { if (tr != selected) tr.style.backgroundColor = "#EEF3FB"; }
        function MOItem(tr) { if (tr != selected) tr.style.backgroundColor = ""; }
        function HLItem(tr) { if (selected) selected.style.backgroundColor = ""; selected = tr; tr.style.backgroundColor = "#C6D7F3"; }
        function cmdChange() {
            selected = null;
            var r = UserManager_UserFind2.GetUser(document.getElementById("Key").value, document.getElementById("cmdBuMen").value, document.getElementById("cmdZiMu").value);
            document.getElementById("UserDIV").innerHTML = r.error ? r.error.Message : r.value;
        }
        function fOK() {
            if (!selected) { alert("请先选择一个用户"); return; }
            var v = {};
            ["Uid", "CName", "BM", "ZW", "Phone"].forEach(function (n) { v[n] = selected.getAttribute(n); });
            window.returnValue = v;
            window.close();
        }
    </script>
</head>
<body>
    <form id="FrmUserFind" runat="server">
        姓名 <input type="text" id="Key" onkeydown="if (event.keyCode == 13) { cmdChange(); return false; }" />
        部门 <asp:DropDownList ID="cmdBuMen" runat="server" />
        职务 <asp:DropDownList ID="cmdZiMu" runat="server" />
        <input type="button" value="查找" onclick="cmdChange();" />
        <div id="UserDIV" style="height:320px;overflow:auto;border:1px solid #999"></div>
        <input type="button" value="确定" onclick="fOK();" /> <input type="button" value="取消" onclick="window.close();" />
    </form>
    <script type="text/javascript">cmdChange();</script>
</body>
</html>
