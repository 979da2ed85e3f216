<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_AddARoomStyle" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>聊天室样式</title>
    <base target="_self" />
    <script type="text/javascript">
        // Each choice is kept in its field hid0..hid5 and shown in its cell select0..select5.
        function pick(n, box) { document.getElementById("select" + n).innerText = box.options[box.selectedIndex].text; }
    </script>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <table cellpadding="3">
            <tr><td>样式名称</td><td colspan="2"><input type="text" id="stylename" runat="server" /></td></tr>
            <tr><td>字体</td><td id="select0" runat="server"></td><td><select name="hid0" onchange="pick(0, this)"><option>宋体</option><option>黑体</option><option>楷体</option><option>Arial</option></select></td></tr>
            <tr><td>字号</td><td id="select1" runat="server"></td><td><select name="hid1" onchange="pick(1, this)"><option>12</option><option>14</option><option>16</option><option>18</option></select></td></tr>
            <tr><td>颜色</td><td id="select2" runat="server"></td><td><select name="hid2" onchange="pick(2, this)"><option>#000000</option><option>#cc0000</option><option>#0000ff</option><option>#008000</option></select></td></tr>
            <tr><td>斜体</td><td id="select3" runat="server"></td><td><select name="hid3" onchange="pick(3, this)"><option value="0">否</option><option value="1">是</option></select></td></tr>
            <tr><td>下划线</td><td id="select4" runat="server"></td><td><select name="hid4" onchange="pick(4, this)"><option value="0">否</option><option value="1">是</option></select></td></tr>
            <tr><td>背景色</td><td id="select5" runat="server"></td><td><select name="hid5" onchange="pick(5, this)"><option>#ffffff</option><option>#ffffcc</option><option>#e0ecff</option></select></td></tr>
            <tr><td colspan="3" align="center"><input type="submit" id="Button1" runat="server" value="添加" onserverclick="Button1_ServerClick1" /></td></tr>
        </table>
    </form>
</body>
</html>
