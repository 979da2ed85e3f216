<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_FileAutoNo" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自动编制文号</title>
    <script type="text/javascript">
        // The dialog frame's function where the page is its own parent.
        function closeWin() { window.close(); }
        // A prefix picked: its text to the prefix box, its next number to the number box.
        function TNChange(f) {
            var o = f.cmdTag.options[f.cmdTag.selectedIndex];
            f.txtTag.value = o ? o.text : "";
            f.txtNum.value = o ? o.value : 1;
            f.gFwBh.value = f.txtNum.value;
        }
        function doIt(f, type) {
            if (type == "删除" && !confirm("删除文号 " + f.txtTag.value + "?")) return;
            if (type == "采用" && f.txtTag.value == "") { alert("请输入文号前缀"); return; }
            if (type == "采用" && typeof Page_ClientValidate == "function" && !Page_ClientValidate()) return;
            f.TypeX.value = type;
            f.submit();
        }
    </script>
</head>
<body onload="TNChange(document.MakeAutoNo)">
    <form id="MakeAutoNo" runat="server">
        <p><asp:Label ID="YearX" runat="server" /> 年</p>
        <p>文号前缀: <asp:DropDownList ID="cmdTag" runat="server" /> <asp:TextBox ID="txtTag" runat="server" /></p>
        <p>编号: <asp:TextBox ID="txtNum" runat="server" Width="60" ReadOnly="true" />
            <input type="checkbox" id="Check_Edit" runat="server" onclick="document.MakeAutoNo.txtNum.readOnly = !this.checked" />修改
            <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="txtNum" Type="Integer" MinimumValue="1" MaximumValue="99999" ErrorMessage="编号应为1-99999的整数" /></p>
        <input type="hidden" id="gFwBh" runat="server" />
        <input type="hidden" id="TypeX" runat="server" />
        <input type="button" value="采用" onclick="doIt(this.form, '采用')" />
        <input type="button" value="删除" onclick="doIt(this.form, '删除')" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
