<%@ Page Language="C#" Inherits="GeogMap_Default" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>地图</title>
    <script type="text/javascript">
        function $id(id) { return document.getElementById(id); }
        // A map picked: the form posts back with its MapId, and the page frames it.
        function SelectChange(id) { $id("MapId").value = id; $id("MapDef").submit(); }
        // The dialogs answer through their argument: 150's add_map sets MapId and posts the form, 192's Add-point posts it.
        function AddMap() { (window.showModalDialog || window.open)("add_map.aspx", window, "dialogWidth:420px;dialogHeight:220px"); }
        // A click on the map in ShowMap.aspx's frame is the new marker's place for 192's Add-point.
        var clickX = null, clickY = null;
        function MapClick(e) {
            if ($id("Lucked").checked) return;
            clickX = e.offsetX; clickY = e.offsetY;
            $id("MailTitle").innerHTML = "标记位置: " + clickX + ", " + clickY;
        }
        function AddPoint() {
            if ($id("MapId").value == "") return alert("请先选择地图");
            if (clickX == null) return alert("请先在地图上点击标记的位置");
            (window.showModalDialog || window.open)("Add-point.aspx?MapId=" + $id("MapId").value + "&x=" + clickX + "&y=" + clickY, window, "dialogWidth:360px;dialogHeight:200px");
        }
        // The markers found (Ajax TurnSeach), ten a page.
        function SearchMeg(key, page) { $id("SearchList").innerHTML = GeogMap_Default.TurnSeach(key, page).value; }
        function Search_Str(str) { $id("Key").value = str; SearchMeg(str, 0); }
        function SeachFilelist(geogId) { GeogMap_Default.SearchFilelist(geogId); }
    </script>
</head>
<body>
    <form id="MapDef" runat="server">
        <input type="hidden" id="MapId" runat="server" />
        地图 <select id="MapSelect" runat="server"></select>
        <input type="button" id="Button1" runat="server" value="添加地图" onclick="AddMap()" />
        <input type="button" id="Button2" runat="server" value="添加标记" onclick="AddPoint()" />
        <input type="checkbox" id="Lucked" runat="server" />锁定
        <asp:LinkButton ID="DelMapLink" runat="server" OnClientClick="return confirm('删除这张地图?')">删除地图</asp:LinkButton>
        <span id="MailTitle" runat="server"></span>
        <br />
        查找标记 <input type="text" id="Key" /> <input type="button" value="查找" onclick="SearchMeg($id('Key').value, 0)" />
        <div id="SearchList"></div>
        <img id="IMG1" runat="server" alt="" style="display:none" />
        <iframe id="MapFrame" runat="server" width="100%" height="520" frameborder="0"></iframe>
    </form>
</body>
</html>
