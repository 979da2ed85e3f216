<%@ Page Language="C#" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<script runat="server">
    // The main frame's tree (left.aspx's first frame): the network, the working server, its databases and
    // the catalogue of the working database; ShowCat the category shown open.
    protected void Page_Load(object sender, EventArgs e)
    {
        MisTreeView1.InitSV = ClsPub.SV;
        MisTreeView1.InitDB = ClsPub.DB;
        MisTreeView1.TopId = -2;
        MisTreeView1.ShowHead = 255;
        MisTreeView1._ShowCat = Request.QueryString["ShowCat"];
    }
</script>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <script type="text/javascript">
        // What the pages call on top.left.frames[0]. 027 FileList: category CID is shown selected.
        function ClickFileTitle(CID, SV, DB) {
            var el = document.getElementById(CID);
            if (el) MisTree_Show(el); else subHide(CID, SV, DB);
        }
        // 116, 284, 335, 336: the categories under PID changed: the tree is read again, PID shown open.
        function subHide(PID, SV, DB) {
            location.replace("tree.aspx?ShowCat=" + PID);
        }
        // 252 addserver (-2, the new server, DB, -2), 366 AddDatabase (-1, SV, the new database, -1): a
        // new server under the network, a new database under server SV.
        function AddTreeNode(PID, SV, DB, Type) {
            var a = document.getElementsByTagName("a"), p = null;
            for (var i = 0; i < a.length; i++) if (a[i].id == PID && (PID == -2 || a[i].getAttribute("sv") == SV)) p = a[i];
            if (!p) return;
            var n = p.cloneNode(false), li = document.createElement("li"), ul = p.nextSibling;
            n.id = Type + 1;
            n.className = "";
            n.setAttribute("sv", SV);
            n.setAttribute("db", DB);
            n.href = n.href.replace(/\?.*/, "?Id=" + n.id + "&SV=" + encodeURIComponent(SV) + "&DB=" + encodeURIComponent(DB));
            n.innerText = Type == -2 ? SV : DB;
            if (!ul) { ul = document.createElement("ul"); p.parentNode.appendChild(ul); }
            li.appendChild(n);
            ul.appendChild(li);
        }
    </script>
</head>
<body style="margin: 4px; font-size: 12px;">
    <uc:MisTreeView ID="MisTreeView1" runat="server" />
</body>
</html>
