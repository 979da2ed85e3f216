<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="Property_Card_MuSie" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>显示样式</title>
    <style type="text/css">
        .sfblue { color: blue; } .sfgreen { color: green; } .sfOlive { color: olive; }
    </style>
    <script type="text/javascript">
        function list(id) { return document.getElementById(id); }
        var picked = null;
        // The list last clicked: its selected fields are the ones added or removed.
        function listclick(l) { picked = l; }
        function move(from, to) {
            for (var i = from.options.length - 1; i >= 0; i--)
                if (from.options[i].selected) { var o = from.options[i]; o.selected = false; to.appendChild(o); }
            Snod();
        }
        // A double click on the standard or extra fields shows the field; on the shown ones hides it again.
        function zhadd() { if (picked && picked != list("ListZH")) move(picked, list("ListZH")); }
        function zhdel() {
            var zh = list("ListZH");
            for (var i = zh.options.length - 1; i >= 0; i--)
                if (zh.options[i].selected) { var o = zh.options[i]; o.selected = false; (o.className == "sfgreen" ? list("ListOF") : list("ListBZ")).appendChild(o); }
            Snod();
        }
        function zhchange() { }
        // The shown fields, in their order, go in sItem (comma-separated); empty deletes the style.
        function Snod() {
            var zh = list("ListZH"), v = [];
            for (var i = 0; i < zh.options.length; i++) v.push(zh.options[i].value);
            document.getElementById("sItem").value = v.join(",");
        }
        // The lists changed here are not posted (their items are the page's own): only sItem is.
        function post(del) {
            if (del) document.getElementById("sItem").value = ""; else Snod();
            var s = document.getElementsByTagName("select");
            for (var i = 0; i < s.length; i++) s[i].selectedIndex = -1;
            document.forms[0].submit();
        }
    </script>
</head>
<body>
    <form id="frmMuSie" runat="server">
        <input type="hidden" id="sItem" name="sItem" />
        <input type="hidden" id="sID" runat="server" />
        <input type="hidden" id="sCID" runat="server" />
        <table>
            <tr><td>分类</td><td id="tdp1" runat="server"></td></tr>
            <tr><td><asp:RadioButton ID="RbSv1" runat="server" GroupName="Sv" Text="上级样式" /></td><td id="tdp2" runat="server"></td></tr>
            <tr><td colspan="2"><asp:RadioButton ID="RbSv2" runat="server" GroupName="Sv" Text="本级样式" /></td></tr>
            <tr><td colspan="2"><asp:RadioButton ID="Rbon1" runat="server" GroupName="on" Text="标准显示" Checked="true" />
                <asp:RadioButton ID="Rbon2" runat="server" GroupName="on" Text="组合显示" /></td></tr>
            <tr id="trRt" runat="server"><td colspan="2">
                <asp:RadioButton ID="tBon1" runat="server" GroupName="tb" Text="1" Checked="true" />
                <asp:RadioButton ID="tBon2" runat="server" GroupName="tb" Text="2" />
                <asp:RadioButton ID="tBon3" runat="server" GroupName="tb" Text="3" />
                <asp:RadioButton ID="tBon4" runat="server" GroupName="tb" Text="4" />
                <asp:RadioButton ID="tBon5" runat="server" GroupName="tb" Text="5" /></td></tr>
            <tr>
                <td>标准属性<br /><asp:ListBox ID="ListBZ" runat="server" Rows="12" SelectionMode="Multiple" Width="160" />
                    <br />附加属性<br /><asp:ListBox ID="ListOF" runat="server" Rows="4" SelectionMode="Multiple" Width="160" /></td>
                <td>显示<br /><asp:ListBox ID="ListZH" runat="server" Rows="17" SelectionMode="Multiple" Width="160" /></td>
            </tr>
            <tr><td colspan="2" align="center"><input type="button" value="确定" onclick="post(false)" />
                <input type="button" id="butSubDel" runat="server" value="删除样式" disabled="disabled" onclick="post(true)" />
                <input type="button" value="取消" onclick="window.close()" /></td></tr>
        </table>
    </form>
</body>
</html>
