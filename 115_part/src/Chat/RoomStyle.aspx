<%@ Page Language="C#" Inherits="Chat_RoomStyle" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>聊天室样式</title>
    <script type="text/javascript">
        // A style chosen in the list is shown in the preview; 新建 opens AddARoomStyle.aspx (004), which submits this form again.
        function chosen() { var s = document.getElementById("stylelist"); return s.selectedIndex < 0 ? null : s.options[s.selectedIndex]; }
        function preview() { var o = chosen(); document.getElementById("choose_preview").innerText = o ? o.text : ""; }
        function addStyle() { showModalDialog("AddARoomStyle.aspx?action=add&mid=<%= Mid %>", window, "dialogWidth:420px;dialogHeight:320px"); }
        function viewStyle() { var o = chosen(); if (!o) { alert("请先选择一个样式！"); return; } showModalDialog("AddARoomStyle.aspx?action=upd&mid=<%= Mid %>&UIStyleId=" + o.value, window, "dialogWidth:420px;dialogHeight:320px"); }
    </script>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <table cellpadding="3">
            <tr><td>当前样式</td><td id="current_preview" runat="server"></td></tr>
            <tr><td>样式</td><td><select id="stylelist" runat="server" size="6" style="width:200px" EnableViewState="false" onchange="preview()"></select></td></tr>
            <tr><td>预览</td><td id="choose_preview" runat="server"></td></tr>
            <tr><td colspan="2"><input type="button" value="新建" onclick="addStyle()" /> <input type="button" value="查看" onclick="viewStyle()" /></td></tr>
        </table>
    </form>
</body>
</html>
