<%@ Page Language="C#" AutoEventWireup="false" Inherits="MailViewRpt4" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>督办通知</title>
<script type="text/javascript">
    // 打印: the notice is printed, then filed as a printed reminder (Mode 2) by the page's Ajax method.
    function PrintNotice() {
        var q = new URLSearchParams(location.search);
        window.print();
        MailViewRpt4.Button2_ServerClick(document.getElementById("CName").value, document.getElementById("TraceCaption").value, document.getElementById("Process").value,
            q.get("CID"), q.get("Sequence"), q.get("BatchID"), q.get("MailID"), function (r) { alert(r.value ? "督办已记录" : "督办失败"); });
    }
</script></head>
<body>
    <form id="Form1" runat="server">
        <h3 align="center">督 办 通 知</h3>
        <input type="text" id="Processor" runat="server" style="border:0" /><input type="hidden" id="Process" runat="server" /><input type="hidden" id="CName" runat="server" />
        <p><textarea id="TraceCaption" runat="server" cols="70" rows="4"></textarea></p>
        <p>督办人: <input type="text" id="Tracer" runat="server" /> 日期: <input type="text" id="Time" runat="server" /> <input type="text" id="Text1" runat="server" style="border:0" /></p>
        <p><input type="text" id="unit" runat="server" style="border:0" /> <input type="text" id="department" runat="server" style="border:0" /><br />
           <input type="text" id="address" runat="server" style="border:0" /> <input type="text" id="postalcode" runat="server" style="border:0" /> <input type="text" id="officephone" runat="server" style="border:0" /></p>
        <input type="button" value="打印" onclick="PrintNotice()" />
    </form>
</body>
</html>
