<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_Process_Add" %>
<%@ Register Src="~/Control/UserTree/UserGTree.ascx" TagPrefix="uc" TagName="UserGTree" %>
<%@ Register Src="~/ProcessMail/ProcessControl.ascx" TagPrefix="uc" TagName="ProcessControl" %>
<html>
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>添加流程</title>
    <script type="text/javascript">
        var q = new URLSearchParams(location.search);
        function Key(k) { for (var p of q) if (p[0].toLowerCase() == k.toLowerCase()) return p[1]; return ""; }
        function El(id) { return document.getElementById(id); }
        var Removed = [];
        // A receiver picked (the tree's or the search's element: CName, Phone) with the settings chosen: a row of the list.
        function AddUser(obj) {
            var process = El("ProcessControl1_Input_hidden");
            var sms = El("Radio1").checked ? 0 : 1, phone = El("Radio3").checked ? El("Phone").value : obj.getAttribute("Phone");
            var zf = El("Radio6").checked ? 1 : El("Radio5").checked ? 2 : 0;
            AddUserTo(process.value, obj.getAttribute("CName"), sms, phone || "", El("proDes").value || process.title, El("Days").value || 0, El("Select1").value, zf, 0);
        }
        function AddUserTo(process, receiver, sms, mphone, pdesc, days, isAnswer, zfright, mailId) {
            var tr = El("List").insertRow(-1);
            tr.Step = { Process: process, Cname: receiver, SMS: sms, Mphone: mphone, Pdesc: pdesc, Days: days, IsAnswer: isAnswer, ZFright: zfright, MailId: mailId };
            [receiver, process, days + "天", sms ? "短信 " + mphone : "", pdesc].forEach(function (t) { tr.insertCell(-1).textContent = t; });
            tr.insertCell(-1).innerHTML = "<a href='javascript:void(0)' onclick='Remove(this)'>删除</a>";
        }
        function Remove(a) { var tr = a.parentNode.parentNode; if (tr.Step.MailId) Removed.push(tr.Step.MailId); tr.remove(); }
        function hiddenList(span) { var t = span.parentNode.nextElementSibling; t.style.display = t.style.display == "none" ? "" : "none"; }
        function AddBM(a) { var rows = a.parentNode.nextElementSibling.rows; for (var i = 0; i < rows.length; i++) AddUser(rows[i]); }
        function Search() { El("Kdiv").innerHTML = ProcessMail_Process_Add.GetUser(Key("CID"), Key("BatChID"), El("Key").value).value; }
        // 确定: the receivers removed go (DelMailTo), those listed before are changed (EditProcess), the new ones added
        // (AddProcess): in the step edited, else after the batch's last step, all in one step when 同一步骤 is ticked.
        function SetDb() {
            var P = ProcessMail_Process_Add, cid = Key("CID"), bid = Key("BatChID"), edit = Key("Type") == "Ch";
            var type = El("Checkbox1").checked ? 11 : 10, rows = El("List").rows, r, first = true;
            var seq = edit ? +Key("Sequence") : P.GetSeq(cid, bid).value;
            for (var m of Removed) if ((r = P.DelMailTo(cid, bid, seq, m)).error) return Failed(r);
            for (var i = 0; i < rows.length; i++) {
                var s = rows[i].Step;
                if (s.MailId) r = P.EditProcess(s.MailId, s.IsAnswer, type, s.Process, s.Cname, s.Days, s.SMS, s.Mphone, s.Pdesc, s.ZFright);
                else {
                    if (!edit && (first || !El("Checkbox2").checked)) seq++;
                    first = false;
                    r = P.AddProcess(cid, bid, seq, s.IsAnswer, type, s.Process, s.Cname, s.Days, s.SMS, s.Mphone, s.Pdesc, s.ZFright);
                }
                if (r.error) return Failed(r);
            }
            if (window.opener) window.opener.location.reload();
            window.close();
        }
        function Failed(r) { alert(r.error.Message); El("Button1").disabled = false; }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="Title2" runat="server" Text="添加流程" /></h3>
        <table>
            <tr><td>处理:</td><td><uc:ProcessControl ID="ProcessControl1" runat="server" /> 说明: <input type="text" id="proDes" runat="server" /></td></tr>
            <tr><td>时限:</td><td><input type="text" id="Days" runat="server" value="3" size="3" />天
                <select id="Select1" runat="server">
                    <option value="0">可不批注</option><option value="1" selected="selected">等待批注</option><option value="2">过期提示</option>
                    <option value="3">每天提示</option><option value="4">过期取消</option>
                </select></td></tr>
            <tr><td>短信:</td><td><input type="radio" id="Radio1" name="SMS" runat="server" checked="true" />不发
                <input type="radio" id="Radio2" name="SMS" runat="server" />发到本人手机
                <input type="radio" id="Radio3" name="SMS" runat="server" />发到 <input type="text" id="Phone" runat="server" /></td></tr>
            <tr><td>转发:</td><td><input type="radio" id="Radio4" name="ZF" runat="server" checked="true" />不限
                <input type="radio" id="Radio6" name="ZF" runat="server" />本部门
                <input type="radio" id="Radio5" name="ZF" runat="server" />不可转发</td></tr>
            <tr><td></td><td><input type="checkbox" id="Checkbox2" runat="server" onclick="El('Checkbox1').disabled = !this.checked" />同一步骤
                <input type="checkbox" id="Checkbox1" runat="server" disabled="disabled" />只要其中一人处理即自动进入下一流程</td></tr>
        </table>
        <table><tr>
            <td valign="top"><uc:UserGTree ID="UserGTree1" runat="server" /></td>
            <td valign="top"><input type="text" id="Key" /> <input type="button" value="查找" onclick="Search()" />
                <div id="Select3" runat="server"><div id="Kdiv" runat="server"></div></div></td>
        </tr></table>
        <table id="List" border="1" cellspacing="0"></table>
        <input type="button" id="Button1" runat="server" value="确定添加" />
        <asp:Label ID="JScipt" runat="server" />
    </form>
</body>
</html>
