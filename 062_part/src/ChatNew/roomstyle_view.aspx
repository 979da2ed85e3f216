<%@ Page Language="C#" Inherits="ChatNew_roomstyle" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body, td { font-size: 12px; }</style>
    <script type="text/javascript">
        // Room r's display style (action show; add or upd its form): font, size, colour, italic, underline, background, each
        // picked into its hidden field (hid0..hid5) for 保存 (Button1); 删除 (Button2) drops it. 057's 样式 tab.
        function pick(n, sel) { document.getElementById("hid" + n).value = sel.value; document.getElementById("select" + n).innerText = sel.options[sel.selectedIndex].text; }
        function go(action) { location.href = "roomstyle_view.aspx?action=" + action + "&r=<%= mid %>"; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <table id="TAB_show" runat="server">
            <tr><td>样式名称</td><td id="stylename_s" runat="server"></td></tr>
            <tr><td>字体</td><td id="select0_s" runat="server"></td></tr>
            <tr><td>字号</td><td id="select1_s" runat="server"></td></tr>
            <tr><td>颜色</td><td id="select2_s" runat="server"></td></tr>
            <tr><td>斜体</td><td id="select3_s" runat="server"></td></tr>
            <tr><td>下划线</td><td id="select4_s" runat="server"></td></tr>
            <tr><td>背景色</td><td id="select5_s" runat="server"></td></tr>
            <tr><td></td><td>
                <input type="button" id="but_add" runat="server" value="添加" onclick="go('add')" />
                <input type="button" id="Button3" runat="server" value="修改" onclick="go('upd')" />
                <input type="button" id="Button2" runat="server" value="删除" onserverclick="Button2_ServerClick" />
            </td></tr>
        </table>
        <table id="TAB_upd_add" runat="server">
            <tr><td>样式名称</td><td><input type="text" id="stylename" runat="server" /></td></tr>
            <tr><td>字体</td><td id="select0" runat="server"></td><td><select onchange="pick(0, this)"><option></option><option>宋体</option><option>黑体</option><option>楷体_GB2312</option><option>Arial</option></select></td></tr>
            <tr><td>字号</td><td id="select1" runat="server"></td><td><select onchange="pick(1, this)"><option></option><option>12</option><option>14</option><option>16</option><option>18</option></select></td></tr>
            <tr><td>颜色</td><td id="select2" runat="server"></td><td><select onchange="pick(2, this)"><option></option><option value="#000">黑色</option><option value="#f00">红色</option><option value="#00f">蓝色</option><option value="#008000">绿色</option></select></td></tr>
            <tr><td>斜体</td><td id="select3" runat="server"></td><td><select onchange="pick(3, this)"><option></option><option value="0">否</option><option value="1">是</option></select></td></tr>
            <tr><td>下划线</td><td id="select4" runat="server"></td><td><select onchange="pick(4, this)"><option></option><option value="0">否</option><option value="1">是</option></select></td></tr>
            <tr><td>背景色</td><td id="select5" runat="server"></td><td><select onchange="pick(5, this)"><option></option><option value="#fff">白色</option><option value="#c0c0c0">银色</option><option value="#fc0">橙黄色</option></select></td></tr>
            <tr><td></td><td><input type="button" id="Button1" runat="server" value="保存" onserverclick="Button1_ServerClick1" /> <input type="button" value="取消" onclick="go('show')" /></td></tr>
        </table>
        <input type="hidden" id="hid0" runat="server" /><input type="hidden" id="hid1" runat="server" /><input type="hidden" id="hid2" runat="server" />
        <input type="hidden" id="hid3" runat="server" /><input type="hidden" id="hid4" runat="server" /><input type="hidden" id="hid5" runat="server" />
    </form>
</body>
</html>
