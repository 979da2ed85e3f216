<%@ Page Language="C#" AutoEventWireup="true" Inherits="MisFrame_PETotal" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>登录评价</title>
    <base target="_self" />
    <script type="text/javascript">
        // 其他: its text is asked for.
        function showothertext() { document.getElementById("div_othertext").style.visibility = "visible"; }
        function hideothertext() { document.getElementById("div_othertext").style.visibility = "hidden"; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <b><span id="opr_tip" runat="server"></span></b>
        <asp:RadioButtonList ID="RadioButtonList1" runat="server" />
        <div id="div_othertext" runat="server" style="visibility:hidden">
            <span id="othertips" runat="server">请注明:</span> <input type="text" id="Text_OtherInfo" runat="server" />
        </div>
        <asp:Button ID="Button1" runat="server" Text="确定" OnClick="Button1_Click" />
        <asp:Button ID="Button2" runat="server" Text="确定" OnClick="Button2_Click" />
    </form>
</body>
</html>
