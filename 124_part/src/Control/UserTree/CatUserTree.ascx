<%@ Control Language="C#" AutoEventWireup="false" Inherits="Control_UserTree_CatUserTree" %>
<script type="text/javascript">
    // A tree of the entries under a category (Ajax GetGroup): a category (suffix #...) opens on a click, an entry
    // runs the control's onclick with obj the entry (Uid its ID, CName its subject); several (groups too, _CanGroup) may be ticked
    // (name <control>_Uid) unless one alone is picked. 查找 lists the entries found below (SearchUser).
    if (!window.CatUserTree) window.CatUserTree = {
        rows: function (r) { return r && r.value && r.value.Rows ? r.value.Rows : []; },
        fill: function (c, el, rows) {
            el.innerHTML = "";
            for (var i = 0; i < rows.length; i++) {
                var row = rows[i], li = document.createElement("div"), isCat = String(row.Suffix || "").charAt(0) == "#";
                li.style.marginLeft = "12px";
                var a = document.createElement("span");
                a.setAttribute("Uid", row.ID); a.setAttribute("CName", row.Subject); a.Uid = row.ID; a.CName = row.Subject;
                a.style.cursor = "pointer"; a.appendChild(document.createTextNode((isCat ? "+ " : "") + row.Subject));
                if ((!isCat || c.group) && !c.one) {
                    var box = document.createElement("input"); box.type = "checkbox"; box.name = c.id + "_Uid"; box.value = row.ID;
                    li.appendChild(box);
                }
                li.appendChild(a);
                if (isCat) {
                    var sub = document.createElement("div"); li.appendChild(sub);
                    a.onclick = (function (id, sub) { return function () {
                        if (sub.innerHTML) sub.innerHTML = "";
                        else CatUserTree.fill(c, sub, CatUserTree.rows(Control_UserTree_CatUserTree.GetGroup(id, c.filter)));
                    }; })(row.ID, sub);
                } else a.onclick = new Function("obj", c.click);
                el.appendChild(li);
            }
        },
        all: function (c) { CatUserTree.fill(c, document.getElementById(c.id + "_GTreeSpan"), CatUserTree.rows(Control_UserTree_CatUserTree.GetGroup(c.top, c.filter))); },
        find: function (c) {
            CatUserTree.fill(c, document.getElementById(c.id + "_GTreeSpan"),
                CatUserTree.rows(Control_UserTree_CatUserTree.SearchUser(c.top, document.getElementById(c.id + "_FindText").value, c.filter)));
        }
    };
    window["<%= ClientID %>"] = { id: "<%= ClientID %>", top: <%= _TopUid %>, filter: "<%= _RowFilter.Replace("\"", "\\\"") %>",
        one: <%= _OneSelect ? "true" : "false" %>, group: <%= _CanGroup ? "true" : "false" %>, click: "<%= _Onclick.Replace("\"", "\\\"") %>" };
</script>
<div id="FindDiv" runat="server">
    <input type="text" id="FindText" runat="server" />
    <input type="button" id="Find" runat="server" value="查找" onclick="CatUserTree.find(window[this.id.slice(0, -5)])" />
    <input type="button" id="allTree" runat="server" value="全部" onclick="CatUserTree.all(window[this.id.slice(0, -8)])" />
</div>
<div id="UserDiv" runat="server"><span id="GTreeSpan" runat="server"></span></div>
<script type="text/javascript">CatUserTree.all(window["<%= ClientID %>"]);</script>
