<%@ Control Language="C#" AutoEventWireup="false" Inherits="MisFrame_LPEtotalControl" %>
<script type="text/javascript">
    // 统计: the purposes and effects of the dates' logins (GetLPEData renders 299's LPEtotal_All.ascx); 打印: 349's print page.
    function LPEData() {
        document.getElementById("LPEData").innerHTML = MisFrame_LPEtotalControl.GetLPEData(document.getElementById("StartTime").value, document.getElementById("EndTime").value).value;
    }
    function LPEPrint() {
        window.open("LPEtotalPrint.aspx?St=" + encodeURIComponent(document.getElementById("StartTime").value) + "&Et=" + encodeURIComponent(document.getElementById("EndTime").value));
    }
</script>
<div>
    从 <input type="text" id="StartTime" runat="server" size="10" /> 到 <input type="text" id="EndTime" runat="server" size="10" />
    <input type="button" value="统计" onclick="LPEData()" /> <input type="button" value="打印" onclick="LPEPrint()" />
</div>
<div id="LPEData"></div>
