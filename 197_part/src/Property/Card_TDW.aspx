<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_TDW" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>单位</title>
    <script type="text/javascript">
        function TestIsDate(box) {
            if (box.value != "" && isNaN(Date.parse(box.value.replace(/-/g, "/")))) { alert("日期格式不对"); box.value = ""; }
        }
        function fProName(cid, kind) { window.showModalDialog("ProName.aspx?CID=" + cid + "&Kind=" + kind, window, "dialogWidth:500px;dialogHeight:400px;status:no"); }
    </script>
</head>
<body>
    <form id="FormBZ" runat="server">
        <input type="hidden" name="tType" />
        <table width="100%">
            <tr><td>路径</td><td><asp:TextBox ID="txtPath" runat="server" ReadOnly="true" Width="100%" /></td></tr>
            <tr><td><asp:Label ID="LabSubject" runat="server" Text="单位名称" /></td>
                <td><asp:TextBox ID="txtSubject" runat="server" Width="100%" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtSubject" ErrorMessage="主题不能为空" Display="Dynamic" EnableClientScript="false" /></td></tr>
            <tr><td><asp:Label ID="LabZTC" runat="server" Text="单位地址" /></td><td><asp:TextBox ID="txtZTC" runat="server" Width="100%" /></td></tr>
            <tr><td><asp:Label ID="LabFLH" runat="server" Text="联系电话" /></td><td><asp:TextBox ID="txtFLH" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LabAuthor" runat="server" Text="电子邮箱" /></td><td><asp:TextBox ID="txtAuthor" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LabFileDate" runat="server" Text="成立日期" /></td>
                <td><asp:TextBox ID="txtFileDate" runat="server" />
                    <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="txtFileDate" Type="Date" MinimumValue="1900-1-1" MaximumValue="2099-12-31" ErrorMessage="1900-1-1~2099-12-31" Display="Dynamic" EnableClientScript="false" /></td></tr>
            <tr><td><asp:Label ID="LabGeogID" runat="server" Text="网址" /></td><td><asp:TextBox ID="txtGeogID" runat="server" Width="100%" /></td></tr>
            <tr><td><asp:Label ID="LabMj" runat="server" Text="密级" /></td><td><asp:DropDownList ID="cmdMj" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LabTag" runat="server" Text="编号" /></td><td><asp:TextBox ID="txtTag" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LabRela" runat="server" Text="对应类别" /></td><td><asp:DropDownList ID="cmdRela" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LabState" runat="server" Text="状态" /></td><td><asp:DropDownList ID="cmdState" runat="server" /></td></tr>
            <tr><td><asp:Label ID="LabSequence" runat="server" Text="顺序" /></td><td><asp:TextBox ID="txtSequence" runat="server" ReadOnly="true" /></td></tr>
            <tr><td><asp:Label ID="LabDescription" runat="server" Text="备注" /></td><td><asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" Width="100%" /></td></tr>
        </table>
        <iframe id="Ifm_LstGL" runat="server" width="100%" frameborder="0"></iframe>
        <input type="submit" value="保存" onclick="this.form.tType.value = 'Save'" />
    </form>
</body>
</html>
