<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_CheckIn" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>打卡</title>
    <script type="text/javascript">
        // The page's JavaScript label calls Click() at once: the machine's MAC address (through WMI, which only
        // Internet Explorer's ActiveX gives; else it stays "Mac", which the page refuses) goes with the punch.
        function Click() {
            var mac = document.getElementById("txtMACAddr");
            try {
                var wmi = new ActiveXObject("WbemScripting.SWbemLocator").ConnectServer(".");
                var e = new Enumerator(wmi.ExecQuery("select MACAddress from Win32_NetworkAdapterConfiguration where IPEnabled = true"));
                if (!e.atEnd()) mac.value = e.item().MACAddress;
            } catch (x) { }
            __doPostBack("CheckTime", "");
        }
    </script>
</head>
<body>
    <form id="formfoo" runat="server">
        <input type="hidden" id="txtMACAddr" runat="server" value="Mac" />
        <asp:LinkButton ID="CheckTime" runat="server" Text="打卡" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
