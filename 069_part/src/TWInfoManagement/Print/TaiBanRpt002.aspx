<%@ Page Language="C#" AutoEventWireup="false" Inherits="TWInfoManagement_Print_TaiBanRpt002" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>台办案件呈批表</title>
</head>
<body>
    <%-- ?CID= a complaint case (016 ComplainOpr): its register and approval steps, to print. --%>
    <form id="form1" runat="server">
        <h3>台办案件呈批表</h3>
        <p>日期 <asp:Label ID="LabFileDate1" runat="server" /></p>
        <table border="1" cellspacing="0">
            <tr><td>台商或台胞</td><td id="td01" runat="server">&nbsp;</td><td>案件名称</td><td id="td02" runat="server">&nbsp;</td></tr>
            <tr><td>登记人</td><td id="td03" runat="server">&nbsp;</td><td>案件号</td><td id="td04" runat="server">&nbsp;</td></tr>
            <tr><td>地理</td><td id="td05" runat="server" colspan="3">&nbsp;</td></tr>
            <tr><td>案件种类</td><td id="td06" runat="server" colspan="3">&nbsp;</td></tr>
            <tr><td>案件性质</td><td id="td07" runat="server" colspan="3">&nbsp;</td></tr>
            <tr><td>案件来由</td><td id="td08" runat="server" colspan="3">&nbsp;</td></tr>
            <tr><td>领导办理批示</td><td id="td09" runat="server" colspan="3">&nbsp;</td></tr>
        </table>
    </form>
</body>
</html>
