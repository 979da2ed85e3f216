<%@ Control Language="C#" AutoEventWireup="false" Inherits="Control_UserTree_UserTree" %>
<script type="text/javascript">
    // The users found by the key (Ajax GetUser, several to tick: GetUserSelect), each row running the control's
    // onclick; the rows' attributes (Uid, CName, Phone ...) are also set as their properties, which the onclick reads.
    window["<%= ClientID %>_SearUser"] = function (key) {
        var r = Control_UserTree_UserTree.<%= _OneSelect ? "GetUser" : "GetUserSelect" %>(key, "<%= _Onclick.Replace("\\", "\\\\").Replace("\"", "\\\"") %>",
            "<%= _ColName %>", "<%= _RowFilter.Replace("\\", "\\\\").Replace("\"", "\\\"") %>");
        var div = document.getElementById("<%= UserDiv.ClientID %>");
        div.innerHTML = r.error ? "" : r.value;
        var rows = div.getElementsByTagName("tr"), names = ["Uid", "IsMember", "CName", "BM", "ZW", "SZBM", "DRZE", "Phone", "YDDH"];
        for (var i = 0; i < rows.length; i++)
            for (var j = 0; j < names.length; j++) if (rows[i].hasAttribute(names[j])) rows[i][names[j]] = rows[i].getAttribute(names[j]);
    };
    // A row of the many-select list: its box (ckb) ticked or not.
    if (!window.SelectClick) window.SelectClick = function (tr) {
        var box = tr.getElementsByTagName("input")[0];
        box.checked = !box.checked;
        tr.style.backgroundColor = box.checked ? "#C6D7F3" : "";
    };
</script>
<div id="FindDiv" runat="server">
    <input type="text" id="FindText" runat="server" />
    <input type="button" id="Find" runat="server" value="查找" />
</div>
<div id="UserDiv" runat="server"></div>
<script type="text/javascript"><%= _LoadScript %></script>
