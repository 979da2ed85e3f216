<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_TMB" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>物品卡片</title>
    <script type="text/javascript">
        // A date typed in the date box: one the browser can't read is refused.
        function TestIsDate(box) {
            if (box.value != "" && isNaN(Date.parse(box.value.replace(/-/g, "/")))) { alert("日期格式不对"); box.focus(); }
        }
        // Save: the page posts itself with tType=Save.
        function Save() { document.getElementById("tType").value = "Save"; document.getElementById("FormBZ").submit(); }
        var isClose = 0;
    </script>
</head>
<body style="margin: 0">
    <form id="FormBZ" runat="server">
        <input type="hidden" id="tType" name="tType" />
        <table cellpadding="2" width="680">
            <tr><td colspan="4"><asp:TextBox ID="txtPath" runat="server" ReadOnly="true" Width="100%" /></td></tr>
            <tr>
                <td><asp:Label ID="LabSubject" runat="server" Text="题名" /></td>
                <td colspan="3"><asp:TextBox ID="txtSubject" runat="server" Width="90%" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtSubject" ErrorMessage="*" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabFileDate" runat="server" Text="日期" /></td><td><asp:TextBox ID="txtFileDate" runat="server" /></td>
                <td><asp:Label ID="LabZTC" runat="server" Text="专题" /></td><td><asp:TextBox ID="txtZTC" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabEmergency" runat="server" Text="紧急程度" /></td><td><asp:TextBox ID="txtEmergency" runat="server" /></td>
                <td><asp:Label ID="LabTag" runat="server" Text="标签" /></td><td><asp:TextBox ID="txtTag" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabAuthor" runat="server" Text="责任者" /></td><td><asp:TextBox ID="txtAuthor" runat="server" /></td>
                <td><asp:Label ID="LabFLH" runat="server" Text="分类号" /></td><td><asp:TextBox ID="txtFLH" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabGeogID" runat="server" Text="区域" /></td><td><asp:TextBox ID="txtGeogID" runat="server" /></td>
                <td><asp:Label ID="LabQuantity" runat="server" Text="数量" /></td>
                <td><asp:TextBox ID="txtQuantity" runat="server" ReadOnly="true" />
                    <asp:RangeValidator ID="RangeValidator2" runat="server" ControlToValidate="txtQuantity" Type="Integer" MinimumValue="0" MaximumValue="32767" ErrorMessage="*" />
                    <asp:RangeValidator ID="RangeValidator3" runat="server" ControlToValidate="txtPages" Type="Integer" MinimumValue="0" MaximumValue="32767" ErrorMessage="*" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabPages" runat="server" Text="领用数" /></td><td><asp:TextBox ID="txtPages" runat="server" ReadOnly="true" /></td>
                <td><asp:Label ID="LabQNum" runat="server" Text="库存" /></td><td><asp:TextBox ID="txtQNum" runat="server" ReadOnly="true" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabQMax" runat="server" Text="库存高限" /></td><td><asp:TextBox ID="txtQMax" runat="server" /></td>
                <td><asp:Label ID="LabQMin" runat="server" Text="库存低限" /></td><td><asp:TextBox ID="txtQMin" runat="server" /></td>
            </tr>
            <tr>
                <td>关联</td><td><asp:DropDownList ID="cmdRela" runat="server" /></td>
                <td>状态</td><td><asp:DropDownList ID="cmdState" runat="server" /></td>
            </tr>
            <tr>
                <td>顺序号</td><td><asp:TextBox ID="txtSequence" runat="server" ReadOnly="true" /></td>
                <td><asp:Label ID="LabMj" runat="server" Text="密级" /></td><td><asp:DropDownList ID="cmdMj" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabDescription" runat="server" Text="说明" /></td>
                <td colspan="3"><asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" Rows="3" Width="90%" /></td>
            </tr>
            <tr><td colspan="4"><iframe id="Ifm_LstGL" runat="server" frameborder="0" style="width:100%;height:80px"></iframe></td></tr>
            <tr><td colspan="4" align="center"><input type="button" value="保存" onclick="Save()" /></td></tr>
        </table>
    </form>
</body>
</html>
