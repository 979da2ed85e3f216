<%@ Page Language="C#" Inherits="ChatNew_WebServiceEntrance" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>在线咨询</title>
    <style type="text/css">
        body { font-size: 12px; }
        ul { list-style: none; margin: 0; padding: 4px; }
        .mouseoutli { cursor: pointer; }
        .mouseoverli { cursor: pointer; background: #e0ecff; }
    </style>
    <script type="text/javascript">
        // A person online is talked to through the new chat's link (ChatNew/Link.aspx, as 003's OnlineService links it),
        // in the visitors' room of his list (type XS: 销售, JS: 技术支持).
        function mouseover_li(li) { li.className = "mouseoverli"; }
        function mouseout_li(li) { li.className = "mouseoutli"; }
        function chat_ws(li, type) { window.open("Link.aspx?Yid=" + document.getElementById("anyoneid").value + "&Tid=" + li.id + "&type=" + type); }
        function chat_ws_xs(li) { chat_ws(li, "XS"); }
        function chat_ws_js(li) { chat_ws(li, "JS"); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <input type="hidden" id="anyoneid" runat="server" />
        <h3 id="wstype" runat="server">在线咨询</h3>
        <div id="div_xs" runat="server"><a href="?type=XS">在线销售咨询</a></div>
        <div id="div_js" runat="server"><a href="?type=JS">在线技术支持</a></div>
        <div id="div_tit" runat="server"></div>
        <ul id="ollist" runat="server"></ul>
        <p><b>留言</b></p>
        <p>主题 <input type="text" name="TextBoxSubject" size="40" /></p>
        <p><textarea name="TextBoxContent" rows="6" cols="50"></textarea></p>
        <asp:Button ID="Button3" runat="server" Text="提交留言" OnClick="Button3_Click" />
    </form>
</body>
</html>
