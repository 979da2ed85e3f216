<%@ Page Language="C#" AutoEventWireup="false" Inherits="Client_Management_CMADDTelFile" EnableEventValidation="false" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>电话记录</title>
    <script type="text/javascript">
        function AttachSubmit() { EditSave(); }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        位置 <input type="text" id="Path" runat="server" readonly="readonly" /><br />
        标题 <input type="text" id="Subject" runat="server" /><br />
        来电人 <input type="text" id="LDR" runat="server" />
        电话 <input type="text" id="DH" runat="server" /><br />
        客户名称 <input type="text" id="DWMC" runat="server" />
        地址 <input type="text" id="GeogID" runat="server" /><br />
        <input type="hidden" id="Type" runat="server" />
        <uc:EditControl ID="EditControl1" runat="server" />
        <input type="button" id="ImageButton1" value="确定" runat="server" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
