<%@ Page Language="C#" Inherits="ProcessMail_ProcessTrace" AutoEventWireup="false" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title>流程跟踪</title>
<script type="text/javascript">
    function Q(k) { return new URLSearchParams(location.search).get(k); }
    function Args() { return [document.getElementById("curProcessor").value, document.getElementById("ReceiveMpNum").value, document.getElementById("Tracecaption").value,
        document.getElementById("Process").value, Q("CID"), Q("SEQUENCE"), Q("BatchID"), Q("MailID")]; }
    function Done(r) { alert(r.value ? "督办已记录" : "督办失败"); location.reload(); }
    function Remind(m) { var a = Args(); a.push(Done); ProcessMail_ProcessTrace[m].apply(null, a); }
    function PrintRemind() { window.open("PrintMode/MailViewRpt4.aspx?CID=" + Q("CID") + "&BatchID=" + Q("BatchID") + "&MailID=" + Q("MailID") + "&Sequence=" + Q("SEQUENCE")); }
</script></head>
<body>
    <form id="Form1" runat="server">
        <p>题名: <asp:Label ID="Subject" runat="server" /> 责任者: <asp:Label ID="Author" runat="server" /> 编号: <asp:Label ID="Tag" runat="server" />
           密级: <asp:Label ID="Mj" runat="server" /> 紧急程度: <asp:Label ID="Emergency" runat="server" /> <asp:Label ID="MailType" runat="server" />
           <asp:Label ID="Function" runat="server" /><asp:Label ID="receiveTime" runat="server" /><asp:Label ID="Agingdemand" runat="server" /></p>
        <asp:DataGrid ID="pTgrid" runat="server" AutoGenerateColumns="false">
            <Columns>
                <asp:BoundColumn DataField="Process" HeaderText="流程" /><asp:BoundColumn DataField="CNameR" HeaderText="被督办人" />
                <asp:BoundColumn DataField="CNameT" HeaderText="督办人" /><asp:BoundColumn DataField="Mode" HeaderText="方式" />
                <asp:BoundColumn DataField="SMSPhone" HeaderText="手机" /><asp:BoundColumn DataField="PSDate" HeaderText="时间" />
                <asp:BoundColumn DataField="Description" HeaderText="内容" />
            </Columns>
        </asp:DataGrid>
        <input type="hidden" id="Process" runat="server" /><input type="hidden" id="curProcessor" runat="server" />
        手机: <asp:TextBox ID="ReceiveMpNum" runat="server" /><br />
        <asp:TextBox ID="Tracecaption" runat="server" TextMode="MultiLine" Columns="60" Rows="3" /><br />
        <input type="button" value="短信督办" onclick="Remind('Button1_ServerClick')" />
        <input type="button" value="电话督办" onclick="Remind('Button2_ServerClick')" />
        <input type="button" value="提示督办" onclick="Remind('PromptInfo')" />
        <input type="button" value="打印督办" onclick="PrintRemind()" />
        <input type="button" id="button5" runat="server" value="办结" />
    </form>
</body>
</html>
