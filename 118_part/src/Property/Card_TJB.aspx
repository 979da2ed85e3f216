<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_TJB" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>标准属性</title>
    <script type="text/javascript">
        var cid = (/[?&]ItemID=(\d+)/i.exec(location.search) || [0, 0])[1];
        function field(id) { return document.getElementById(id); }
        // A date the browser can't read is refused.
        function TestIsDate(box) {
            if (box.value != "" && isNaN(Date.parse(box.value.replace(/-/g, "/")))) { alert("日期格式不对"); box.value = ""; }
        }
        // The author picked from those of the folder (189's AuthorList.aspx).
        function onAuthorNo() {
            var r = window.showModalDialog("AuthorList.aspx?CID=" + cid, window, "dialogWidth:300px;dialogHeight:150px;status:no");
            if (r != null) field("txtAuthor").value = r;
        }
        // The document number made for the date's year (168's FileAutoNo.aspx).
        function onFileAutoNo() {
            var y = new Date(Date.parse(field("txtFileDate").value.replace(/-/g, "/"))).getFullYear() || new Date().getFullYear();
            var r = window.showModalDialog("FileAutoNo.aspx?YearX=" + y, window, "dialogWidth:320px;dialogHeight:220px;status:no");
            if (r != null) field("txtTag").value = r;
        }
        // Save: the page posts itself with tType=Save.
        function Save() { field("tType").value = "Save"; field("FormBZ").submit(); }
    </script>
</head>
<body style="margin: 0">
    <form id="FormBZ" runat="server">
        <input type="hidden" id="tType" name="tType" />
        <table cellpadding="2" width="680">
            <tr><td>路径</td><td colspan="3"><asp:TextBox ID="txtPath" runat="server" ReadOnly="true" Width="100%" /></td></tr>
            <tr>
                <td><asp:Label ID="LabSubject" runat="server" Text="题名" /></td>
                <td colspan="3"><asp:TextBox ID="txtSubject" runat="server" Width="90%" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtSubject" ErrorMessage="*" EnableClientScript="false" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabAuthor" runat="server" Text="责任者" /></td><td><asp:TextBox ID="txtAuthor" runat="server" /></td>
                <td><asp:Label ID="LabFileDate" runat="server" Text="日期" /></td><td><asp:TextBox ID="txtFileDate" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabEmergency" runat="server" Text="缓急程度" /></td><td><asp:DropDownList ID="cmdEmergency" runat="server" /></td>
                <td><asp:Label ID="LabTag" runat="server" Text="编号" /></td><td><asp:TextBox ID="txtTag" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabPages" runat="server" Text="页数" /></td>
                <td><asp:TextBox ID="txtPages" runat="server" />
                    <asp:RangeValidator ID="RangeValidator2" runat="server" ControlToValidate="txtPages" Type="Integer" MinimumValue="0" MaximumValue="32767" ErrorMessage="*" EnableClientScript="false" /></td>
                <td><asp:Label ID="LabQuantity" runat="server" Text="数量" /></td>
                <td><asp:TextBox ID="txtQuantity" runat="server" />
                    <asp:RangeValidator ID="RangeValidator3" runat="server" ControlToValidate="txtQuantity" Type="Integer" MinimumValue="0" MaximumValue="32767" ErrorMessage="*" EnableClientScript="false" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabBGQX" runat="server" Text="保管期限" /></td><td><asp:DropDownList ID="cmdBGQX" runat="server" /></td>
                <td><asp:Label ID="LabQZH" runat="server" Text="全宗号" /></td><td><asp:DropDownList ID="cmdQZH" runat="server" /></td>
            </tr>
            <tr id="TRlabarchiveno" runat="server">
                <td><asp:Label ID="LabArchiveNO" runat="server" Text="类目/档号" /></td><td colspan="3"><asp:TextBox ID="txtArchiveNO" runat="server" ReadOnly="true" /></td>
            </tr>
            <tr>
                <td><a id="Ackdt" runat="server"><asp:Label ID="LabGeogID" runat="server" Text="存放地点" /></a></td><td><asp:TextBox ID="txtGeogID" runat="server" /></td>
                <td><asp:Label ID="LabRela" runat="server" Text="对应类别" /></td><td><asp:DropDownList ID="cmdRela" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabState" runat="server" Text="状态" /></td><td><asp:DropDownList ID="cmdState" runat="server" /></td>
                <td><asp:Label ID="LabTier_Sequence" runat="server" Text="顺序" /></td><td><asp:TextBox ID="txtTier_Sequence" runat="server" ReadOnly="true" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabMj" runat="server" Text="密级" /></td><td><asp:DropDownList ID="cmdMj" runat="server" /></td>
                <td><asp:Label ID="LabZTC" runat="server" Text="主题词" /></td><td><asp:TextBox ID="txtZTC" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabFLH" runat="server" Text="分类号" /></td><td colspan="3"><asp:TextBox ID="txtFLH" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="LabDescription" runat="server" Text="备注" /></td>
                <td colspan="3"><asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" Rows="3" Width="90%" /></td>
            </tr>
            <tr><td colspan="4"><iframe id="Ifm_LstGL" runat="server" frameborder="0" style="width:100%;height:80px"></iframe></td></tr>
            <tr><td colspan="4" align="center"><input type="button" value="保存" onclick="Save()" /></td></tr>
        </table>
    </form>
</body>
</html>
