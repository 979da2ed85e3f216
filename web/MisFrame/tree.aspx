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
        MisTreeView1.JavaScript_oncontextmenu = "RightMenu(el);";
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
        // 116, 284, 335, 336: the categories under PID changed: the tree is read again, PID shown open. Its own path:
        // a dialog under /File/ that calls it would have a bare "tree.aspx" taken against its own folder.
        function subHide(PID, SV, DB) {
            location.replace(location.pathname + "?ShowCat=" + PID);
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
        // 312 defarcprebox, 351 defsendbox: the folder CID becomes the default pre-archive box (STATE 39) or the
        // user's send box (107), through 067's setstate.aspx; the tree's item 38 makes it the notice box (gAID).
        function setState(SV, DB, CID, STATE) {
            var x = new XMLHttpRequest();
            x.open("GET", "../File/setstate.aspx?SV=" + encodeURIComponent(SV) + "&DB=" + encodeURIComponent(DB) + "&CID=" + CID + "&STATE=" + STATE, false);
            x.send();
        }
        // 335 autotier_sequence: the right frame, whose list it reads again.
        function GetRightWindow() { return top.right; }
        // A node's context menu: the items rightmenu.aspx (270) gives for it (MenuData.xml with the user's rights).
        function RightMenu(el) {
            var id = el.id, sv = el.getAttribute("sv"), db = el.getAttribute("db"), x = new XMLHttpRequest();
            x.open("POST", "rightmenu.aspx", false);
            x.setRequestHeader("Content-Type", "application/x-www-form-urlencoded");
            x.send("sv=" + encodeURIComponent(sv) + "&db=" + encodeURIComponent(db) + "&cid=" + id + "&istv=true&mpara=" +
                (id == -2 ? "ALLNET,1" : id == -1 ? "SERVER,1" : "DB,1"));
            // Read as text: Mono writes the DTD as "<!DOCTYPE Root[", which Chromium's XML parser refuses.
            var m = document.getElementById("Menu"), h = "";
            x.responseText.replace(/mId="m(\d+)" mText="([^"]*)" mEnable="(\d)" mVisible="(\d)"/g, function (a, no, text, enable, visible) {
                if (visible == "1") h += enable == "1" ? "<div><a href='javascript:void(0)' onclick='MenuClick(" + no + "," + id + ")'>" + text + "</a></div>"
                    : "<div style='color:gray'>" + text + "</div>";
            });
            // Items no menu row numbers: 修改描述 (053) of the network, a server or a database, 数据整理 (127) of a database,
            // 移动 (284) of an entry.
            if (id <= 0) h += "<div><a href='javascript:void(0)' onclick='MenuClick(\"Desc\"," + id + ")'>修改描述</a></div>";
            if (id == 0) h += "<div><a href='javascript:void(0)' onclick='MenuClick(\"ReTier\"," + id + ")'>数据整理</a></div>";
            // 添加服务器 (252) of the network, 添加数据库 (366) of a server.
            if (id == -2) h += "<div><a href='javascript:void(0)' onclick='MenuClick(\"AddServer\"," + id + ")'>添加服务器</a></div>";
            if (id == -1) h += "<div><a href='javascript:void(0)' onclick='MenuClick(\"AddDatabase\"," + id + ")'>添加数据库</a></div>";
            if (id > 0) h += "<div><a href='javascript:void(0)' onclick='MenuClick(\"Move\"," + id + ")'>移动</a></div>";
            m.innerHTML = h;
            m.style.left = event.clientX + "px";
            m.style.top = event.clientY + "px";
            m.style.display = h ? "" : "none";
            MenuNode = el;
        }
        var MenuNode;
        // 1 刷新: the node read again; 45 新建目录: 208's dialog (a top category under a database, a category
        // under a category), then the node read again; 46 新建文件: 332's dialog, whose answer ("0&IsTl=3&PID=..")
        // opens the new entry's card (086 makes it); 102 上传文件: 325's dialog, which reads the right frame again.
        function MenuClick(no, id) {
            document.getElementById("Menu").style.display = "none";
            var sv = MenuNode.getAttribute("sv"), db = MenuNode.getAttribute("db");
            if (no == 45) showModalDialog("../File/mireMexAddCategory.aspx?PID=" + id + "&suf=" + (id > 0 ? "Category" : "OrgCategory"), window, "dialogWidth:560px;dialogHeight:420px");
            if (no == 46) { var r = showModalDialog("../File/mireMexAddFile.aspx?CID=" + id, window, "dialogWidth:420px;dialogHeight:260px"); if (r) window.open("../Property/mireMexCards.aspx?ItemID=" + r + "&ISTV=true"); }
            if (no == 102) showModalDialog("../File/updatafile.aspx?CID=" + id, top.right, "dialogWidth:460px;dialogHeight:360px");
            if (no == 1 || no == 45) subHide(id, sv, db);
            // Desc: 053's dialog, whose form posts to 233's redesc.aspx; that gives the selected node the new caption
            // (left frame rWDesc) and reads the right frame again, its dialog argument. ReTier: 127's dialog.
            if (no == "Desc") {
                MisTree_Select(MenuNode);
                showModalDialog("redescription.aspx?SV=" + (id < -1 ? "" : encodeURIComponent(sv)) + "&DB=" + (id < 0 ? "" : encodeURIComponent(db)), top.right, "dialogWidth:420px;dialogHeight:220px");
            }
            if (no == "ReTier") showModalDialog("../File/Retier.aspx", window, "dialogWidth:360px;dialogHeight:160px");
            // AddServer, AddDatabase: their dialogs, which add the new node here (AddTreeNode) and show it in the right frame.
            if (no == "AddServer") showModalDialog("addserver.aspx", window, "dialogWidth:360px;dialogHeight:200px");
            if (no == "AddDatabase") showModalDialog("AddDatabase.aspx?SV=" + encodeURIComponent(sv), window, "dialogWidth:360px;dialogHeight:200px");
            // Move: 284's dialog, which submits its argument's form and reads the tree again at the node's old place.
            if (no == "Move") showModalDialog("../File/moveto.aspx?CID=" + id, top.right, "dialogWidth:420px;dialogHeight:420px");
            // 39 预归档箱 (312), 107 发送箱 (351), 40 自动排序 (335), 41 修改档号 (336): their dialogs on the node.
            var dialog = { 39: "../File/defarcprebox.aspx", 107: "../File/defsendbox.aspx", 40: "../File/autotier_sequence.aspx", 41: "../File/ArchiveNoUpdate.aspx" }[no];
            if (dialog) showModalDialog(dialog + "?CID=" + id, window, "dialogWidth:420px;dialogHeight:240px");
            // 38 设为公告箱: no dialog, the folder becomes the notice box once confirmed.
            if (no == 38 && confirm("设为公告箱?")) setState(sv, db, id, 38);
            // 108 设为个人通讯录: the folder becomes the user's address book (gMyTXL<uid>, which 296's 收件人 and the SMS pickers list).
            if (no == 108) setState(sv, db, id, 108);
            // 36 设为论坛目录: the forum (gBbsID, which 207 searches) once confirmed; 37 设为收件箱: the user's inbox (g<uid>, where 185's 复制 stores).
            if (no == 36 && confirm("设为论坛目录?")) setState(sv, db, id, 36);
            if (no == 37) setState(sv, db, id, 37);
        }
    </script>
</head>
<body style="margin: 4px; font-size: 12px;" onclick="document.getElementById('Menu').style.display='none'">
    <div id="Menu" style="display:none; position:absolute; background:#fff; border:1px solid #888; padding:2px 8px;"></div>
    <uc:MisTreeView ID="MisTreeView1" runat="server" />
</body>
</html>
