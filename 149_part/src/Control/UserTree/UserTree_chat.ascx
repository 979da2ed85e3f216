<%@ Control Language="C#" AutoEventWireup="false" Inherits="Control_UserTree_UserTree_chat" %>
<script type="text/javascript">
    // The chat's user tree: the users and groups under a group (GetGroup; a group opened by its [+]); _CheckUser "ol" shows only
    // those online (CheckOnline), "chatmember" only those not yet members of room _ChatroomID (CheckMemberExist); a group that
    // shows none gives _GroupNullTip. A name's click runs the host's _Onclick with obj (Uid, CName, ZW); with _OneSelect off each
    // has a box (ckb a user, ckb_g a group) for the host's form. 查找 lists the users found (SearchUser).
    var <%= ClientID %> = {
        Click: function (obj) { <%= _Onclick %> },
        Shown: function (u) {
            var check = "<%= _CheckUser %>";
            if (check == "ol") return Control_UserTree_UserTree_chat.CheckOnline(u.UID).value;
            if (check == "chatmember") return !Control_UserTree_UserTree_chat.CheckMemberExist(<%= _ChatroomID %>, u.UID).value;
            return true;
        },
        Show: function (box, r) {
            if (r.error) { box.innerHTML = r.error.Message; return; }
            box.innerHTML = "";
            var self = this;
            r.value.Rows.forEach(function (u) {
                var group = u.IsMember == 1;
                if (!group && !self.Shown(u)) return;
                var div = document.createElement("div"), a = document.createElement("a");
                [["Uid", u.UID], ["CName", u.CName], ["ZW", u.DRZW], ["IsMember", u.IsMember]].forEach(function (p) { a.setAttribute(p[0], p[1] == null ? "" : p[1]); });
                a.Uid = u.UID; a.CName = u.CName;
                a.href = "javascript:void(0)"; a.textContent = u.CName;
                if (!group || <%= _CanGroup ? "true" : "false" %>) {
                    a.onclick = function () { self.Click(this); };
                    if (!<%= _OneSelect ? "true" : "false" %>) div.innerHTML = "<input type=\"checkbox\" name=\"" + (group ? "ckb_g" : "ckb") + "\" value=\"" + u.UID + "\" />";
                }
                if (group) {
                    var open = document.createElement("a"), sub = document.createElement("div");
                    open.href = "javascript:void(0)"; open.textContent = "[+]"; sub.style.marginLeft = "16px";
                    open.onclick = function () { if (sub.innerHTML == "") self.Show(sub, Control_UserTree_UserTree_chat.GetGroup(u.UID, self.Filter)); else sub.innerHTML = ""; };
                    div.appendChild(open); div.appendChild(a); div.appendChild(sub);
                } else div.appendChild(a);
                box.appendChild(div);
            });
            if (box.innerHTML == "") box.innerHTML = "<%= _GroupNullTip %>";
        },
        Filter: "<%= _RowFilter.Replace("\"", "\\\"") %>",
        All: function () { this.Show(document.getElementById("<%= UserDiv.ClientID %>"), Control_UserTree_UserTree_chat.GetGroup(<%= _TopUid %>, this.Filter)); },
        Find: function () { this.Show(document.getElementById("<%= UserDiv.ClientID %>"), Control_UserTree_UserTree_chat.SearchUser(document.getElementById("<%= FindText.ClientID %>").value, this.Filter)); }
    };
</script>
<span id="GTreeSpan" runat="server">
    <div id="FindDiv" runat="server">
        <input type="text" id="FindText" runat="server" />
        <input type="button" id="Find" runat="server" value="查找" />
        <input type="button" id="allTree" runat="server" value="全部" />
    </div>
    <div id="UserDiv" runat="server" style="overflow: auto"></div>
</span>
<script type="text/javascript">
    // The list's height (_InnerHeight, which the pages set): a server control's attribute takes no inline expression.
    document.getElementById("<%= UserDiv.ClientID %>").style.height = "<%= _InnerHeight %>px";
    document.getElementById("<%= Find.ClientID %>").onclick = function () { <%= ClientID %>.Find(); };
    document.getElementById("<%= allTree.ClientID %>").onclick = function () { <%= ClientID %>.All(); };
    <%= ClientID %>.All();
</script>
