<%@ Page Language="C#" AutoEventWireup="false" Inherits="usrList2" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>选择用户</title>
    <script type="text/javascript">
        // The users and groups (groups in blue) picked; 确定 gives the opener their mobile numbers (a group's: its members',
        // getUsrPhoneNum; a user's: getSpecifyFieldValue YDDH) as the dialog's returnValue, comma-separated.
        function fOK() {
            var sel = document.getElementById("Mul_SelSrc"), nums = [];
            for (var i = 0; i < sel.options.length; i++) {
                var o = sel.options[i];
                if (!o.selected) continue;
                var r = o.style.color ? usrList2.getUsrPhoneNum(o.value) : usrList2.getSpecifyFieldValue("YDDH", o.value);
                if (!r.error && r.value) nums.push(r.value);
            }
            if (nums.length == 0) { alert("所选用户没有手机号码"); return; }
            window.returnValue = nums.join(",");
            document.getElementById("Result").textContent = window.returnValue;
            window.close();
        }
    </script>
</head>
<body style="font-size:12px">
    <form id="Form1" runat="server">
        <input type="text" id="Text1" runat="server" /> <asp:Button ID="Button1" runat="server" Text="查找" /><br />
        <select id="Mul_SelSrc" runat="server" multiple="true" size="15" style="width:300px" ondblclick="fOK();"></select><br />
        <input type="button" value="确定" onclick="fOK();" /> <input type="button" value="取消" onclick="window.close();" />
        <div id="Result"></div>
    </form>
</body>
</html>
