<%@ Control Language="C#" AutoEventWireup="false" Inherits="Control_UserTree_UserGTree" %>
<script type="text/javascript">
    // The users and groups under a group (GetGroup; IsMember 1 a group, opened by its [+]); a name's click runs the host's
    // _Onclick with obj, an element holding the row as Uid, CName, BM, ZW, Phone, IsMember (a right click _Oncontextmenu). 查找 lists the users found (SearchUser).
    var <%= ClientID %> = {
        Click: function (obj) { <%= _Onclick %> },
        Menu: function (obj) { <%= _Oncontextmenu %> },
        Show: function (box, r) {
            if (r.error) { box.innerHTML = r.error.Message; return; }
            box.innerHTML = "";
            r.value.Rows.forEach(function (u) {
                var group = u.IsMember == 1, div = document.createElement("div"), a = document.createElement("a");
                [["Uid", u.UID], ["CName", u.CName], ["BM", u.SZBM], ["ZW", u.DRZW], ["Phone", u.YDDH], ["IsMember", u.IsMember]].forEach(function (p) { a.setAttribute(p[0], p[1] == null ? "" : p[1]); });
                a.href = "javascript:void(0)"; a.textContent = u.CName;
                if (!group || <%= _CanGroup ? "true" : "false" %>) a.onclick = function () { <%= ClientID %>.Click(this); };
                <% if (_Oncontextmenu != "") { %>a.oncontextmenu = function () { <%= ClientID %>.Menu(this); return false; };<% } %>
                if (group) {
                    var open = document.createElement("a"), sub = document.createElement("div");
                    open.href = "javascript:void(0)"; open.textContent = "[+]"; sub.style.marginLeft = "16px";
                    open.onclick = function () { if (sub.innerHTML == "") <%= ClientID %>.Show(sub, Control_UserTree_UserGTree.GetGroup(u.UID, <%= ClientID %>.Filter)); else sub.innerHTML = ""; };
                    div.appendChild(open); div.appendChild(a); div.appendChild(sub);
                } else div.appendChild(a);
                box.appendChild(div);
            });
        },
        Filter: "<%= _RowFilter.Replace("\"", "\\\"") %>",
        All: function () { this.Show(document.getElementById("<%= UserDiv.ClientID %>"), Control_UserTree_UserGTree.GetGroup(<%= _TopUid %>, this.Filter)); },
        Find: function () { this.Show(document.getElementById("<%= UserDiv.ClientID %>"), Control_UserTree_UserGTree.SearchUser(document.getElementById("<%= FindText.ClientID %>").value, this.Filter)); }
    };
</script>
<span id="GTreeSpan" runat="server">
    <div id="FindDiv" runat="server">
        <input type="text" id="FindText" runat="server" />
        <input type="button" id="Find" runat="server" value="查找" />
        <input type="button" id="allTree" runat="server" value="全部" />
    </div>
    <div id="UserDiv" runat="server"></div>
</span>
<script type="text/javascript">
    document.getElementById("<%= Find.ClientID %>").onclick = function () { <%= ClientID %>.Find(); };
    document.getElementById("<%= allTree.ClientID %>").onclick = function () { <%= ClientID %>.All(); };
    <%= ClientID %>.All();
</script>
