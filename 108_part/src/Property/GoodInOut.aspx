<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_GoodInOut" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title><%= Card %></title>
    <script type="text/javascript">
        // The form posts into the hidden frame; its answer calls these (the dialog's opener, its closing).
        function GetdialogArguments() { return window.dialogArguments || window.opener; }
        function closeWin() { window.close(); }
    </script>
</head>
<body>
    <form id="FormGIO" runat="server" target="GIOFrame">
        <table>
            <tr><td>编号：</td><td><asp:TextBox ID="txtTag" runat="server" ReadOnly="true" /></td></tr>
            <tr><td>名称：</td><td><asp:TextBox ID="txtSubject" runat="server" ReadOnly="true" /></td></tr>
            <tr><td>责任者：</td><td><asp:TextBox ID="txtAuthor" runat="server" ReadOnly="true" /></td></tr>
            <tr><td>经办人：</td><td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
            <tr><td id="TDday" runat="server">领用日期：</td><td><asp:TextBox ID="txtFileDate" runat="server" /></td></tr>
            <tr><td id="TDpes" runat="server">领用人：</td><td><asp:TextBox ID="txtGetPerson" runat="server" /></td></tr>
            <tr><td id="TDnum" runat="server">领用数量：</td><td><asp:TextBox ID="txtNum" runat="server" />
                <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="txtNum" Type="Integer" MinimumValue="1" MaximumValue="32767" ErrorMessage="请输入数量" Display="Dynamic" /></td></tr>
            <tr><td>说明：</td><td><asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" /></td></tr>
        </table>
        <asp:Button ID="butSubmit" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
    <iframe name="GIOFrame" style="display:none"></iframe>
</body>
</html>
