<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailToList" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>流程列表</title>
    <script type="text/javascript">
        var q = new URLSearchParams(location.search);
        function Key(k) { for (var p of q) if (p[0].toLowerCase() == k.toLowerCase()) return p[1]; return ""; }
        function Args() { return "CID=" + Key("CID") + "&BatChID=" + Key("BatChID") + "&MailId=" + Key("MailId"); }
        // The steps, their receivers and opinions (GetMaito's second answer: a table a step).
        function Load() {
            ProcessMail_MailToList.GetMaito(Key("CID"), Key("BatChID"), Key("MailId"), function (r) { document.getElementById("List").innerHTML = r.value[1]; });
        }
        // 编辑流程: the step (Sequence) of the list (ProTable<Sequence>) whose button was clicked.
        function EditPro() { window.open("Mail_Send.aspx?" + Args() + "&Type=Ch&Sequence=" + event.target.closest("div[id^=ProTable]").id.substring(8)); }
        function AddPro() { window.open("Mail_Send.aspx?" + Args()); }
        function DelmailTo(seq, mail) {
            if (!confirm("删除该处理人?")) return;
            ProcessMail_MailToList.DelMailTo(Key("CID"), Key("BatChID"), seq, mail, function () { Load(); });
        }
        function MailMessBox(img, id) { var t = document.getElementById(id); t.style.display = t.style.display == "none" ? "" : "none"; }
        function showpage(a, id) {
            var d = a.parentNode.parentNode.querySelectorAll("div[id^=Page]");
            for (var i = 0; i < d.length; i++) d[i].style.display = d[i].id == id ? "" : "none";
        }
    </script>
</head>
<body onload="Load()">
    <form id="form1" runat="server">
        <a id="AddModel" runat="server" href="javascript:AddPro()">添加流程</a>
        <a id="saveModel" runat="server" href="javascript:window.open('ProcessModel/save.aspx?type=save&Mid=' + Key('MailId'))">存为流程模板</a>
        <asp:HyperLink ID="Pm1" runat="server" Target="_blank" Text="打印1" />
        <asp:HyperLink ID="Pm2" runat="server" Target="_blank" Text="打印2" />
        <asp:HyperLink ID="Pm3" runat="server" Target="_blank" Text="打印3" />
        <a id="MailListMore" runat="server" target="_blank">更多</a>
        <input type="button" id="StopProcess" runat="server" value="终止流程" style="display:none" />
        <div id="List"></div>
    </form>
</body>
</html>
