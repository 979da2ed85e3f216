<%@ Page Language="C#" AutoEventWireup="true" Inherits="CheckCard_Check" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>打卡</title>
    <script type="text/javascript">
        // The computer's network address (WMI, an ActiveX object of Internet Explorer) into txtMACAddr, then the punch.
        function Click() {
            try {
                var items = new Enumerator(new ActiveXObject("WbemScripting.SWbemLocator").ConnectServer(".").ExecQuery("SELECT MACAddress FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled=True"));
                if (!items.atEnd()) document.getElementById("txtMACAddr").value = items.item().MACAddress;
            } catch (e) { }
            document.getElementById("CheckTime").click();
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <input type="hidden" id="txtMACAddr" runat="server" value="Mac" />
        <asp:Button ID="CheckTime" runat="server" Text="打卡" OnClick="CheckTime_Click1" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
