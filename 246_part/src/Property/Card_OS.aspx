<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_OS" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>搜索条件</title>
    <script type="text/javascript">
        function $id(id) { return document.getElementById(id); }
        // 不指定分类 (true) or 指定分类 (false): the path and its picker follow.
        function onRdF(all) {
            $id("txtPath").disabled = all; $id("imgPath").disabled = all;
            if (all) { $id("txtCategoryID").value = 0; $id("txtPath").value = ""; }
        }
        // The category to search in, by its number: its path from GetSubject, or why it can't be one.
        function pulldownNew() {
            if ($id("Radio1").checked) return;
            var id = prompt("分类目录的编号:", $id("txtCategoryID").value);
            if (id == null || !/^\d+$/.test(id)) return;
            var s = Property_Card_OS.GetSubject(parseInt(id, 10)).value;
            if (s.charAt(0) == "×") { alert(s.substring(1)); return; }
            $id("txtCategoryID").value = id; $id("txtPath").value = s;
        }
        function pulldown(el) { el.style.display = el.style.display == "none" ? "" : "none"; }
        function treeItemClick(el) { $id("txtCategoryID").value = el.id; $id("txtPath").value = Property_Card_OS.GetSubject(el.id).value; pulldown($id("pdT")); }
    </script>
</head>
<body style="margin: 0; font-size: 12px">
    <form id="frmSearch" runat="server">
        <table cellpadding="2" width="680">
            <tr>
                <td colspan="2">
                    <asp:RadioButton ID="Radio1" runat="server" GroupName="RdF" Text="不指定分类" />
                    <asp:RadioButton ID="Radio2" runat="server" GroupName="RdF" Text="指定分类" />
                    <input type="hidden" id="txtCategoryID" runat="server" value="0" />
                    <asp:TextBox ID="txtPath" runat="server" Width="360" />
                    <img id="imgPath" runat="server" alt="选择…" style="cursor: pointer" />
                    <div id="pdT" style="display: none"><uc:MisTreeView ID="MisTreeView1" runat="server" /></div>
                </td>
                <td rowspan="6" valign="top"><iframe id="IFRAME_Img" runat="server" frameborder="0" scrolling="no" style="width: 120px; height: 100px"></iframe></td>
            </tr>
            <tr><td>关键词</td><td><asp:TextBox ID="txtSearch" runat="server" Width="360" /></td></tr>
            <tr>
                <td>日期</td>
                <td><input type="text" id="txtDate1" runat="server" size="12" /><img id="IMG1" runat="server" alt="" />
                    <asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="txtDate1" Type="Date" CultureInvariantValues="true" MinimumValue="1901-01-01" MaximumValue="2099-12-31" ErrorMessage="日期不对" />
                    至 <input type="text" id="txtDate2" runat="server" size="12" /><img id="IMG2" runat="server" alt="" />
                    <asp:RangeValidator ID="RangeValidator2" runat="server" ControlToValidate="txtDate2" Type="Date" CultureInvariantValues="true" MinimumValue="1901-01-01" MaximumValue="2099-12-31" ErrorMessage="日期不对" /></td>
            </tr>
            <tr>
                <td>范围</td>
                <td><asp:CheckBox ID="ChOtherField" runat="server" Text="附加属性" />
                    <asp:CheckBox ID="Chfulltext" runat="server" Text="全文" />
                    <asp:CheckBox ID="Chcategory" runat="server" Text="目录" />
                    <asp:CheckBox ID="ChCatalog" runat="server" Text="文件" />
                    <asp:CheckBox ID="ChonlyArchive" runat="server" Text="只查档案" />
                    <asp:CheckBox ID="ChonlyNOArchive" runat="server" Text="只查非档案" /></td>
            </tr>
            <tr>
                <td>排序</td>
                <td id="TDdv" runat="server">
                    <asp:CheckBox ID="CheckBox1" runat="server" Text="第一排序" />
                    <asp:DropDownList ID="dbList1" runat="server">
                        <asp:ListItem>编号</asp:ListItem><asp:ListItem>题名</asp:ListItem><asp:ListItem>责任者</asp:ListItem><asp:ListItem>日期</asp:ListItem>
                        <asp:ListItem>层内顺序</asp:ListItem><asp:ListItem>密级</asp:ListItem><asp:ListItem>保管期限</asp:ListItem><asp:ListItem>顺序号</asp:ListItem>
                        <asp:ListItem>缓急程度</asp:ListItem><asp:ListItem>存放地点</asp:ListItem><asp:ListItem>档号(类目)</asp:ListItem><asp:ListItem>归档号</asp:ListItem>
                    </asp:DropDownList>
                    <asp:RadioButton ID="RadioButton1" runat="server" GroupName="Order1" Text="升序" Checked="true" />
                    <asp:RadioButton ID="RadioButton2" runat="server" GroupName="Order1" Text="降序" /><br />
                    <asp:CheckBox ID="CheckBox2" runat="server" Text="第二排序" />
                    <asp:DropDownList ID="dbList2" runat="server">
                        <asp:ListItem>编号</asp:ListItem><asp:ListItem>题名</asp:ListItem><asp:ListItem>责任者</asp:ListItem><asp:ListItem>日期</asp:ListItem>
                        <asp:ListItem>层内顺序</asp:ListItem><asp:ListItem>密级</asp:ListItem><asp:ListItem>保管期限</asp:ListItem><asp:ListItem>顺序号</asp:ListItem>
                        <asp:ListItem>缓急程度</asp:ListItem><asp:ListItem>存放地点</asp:ListItem><asp:ListItem>档号(类目)</asp:ListItem><asp:ListItem>归档号</asp:ListItem>
                    </asp:DropDownList>
                    <asp:RadioButton ID="RadioButton3" runat="server" GroupName="Order2" Text="升序" Checked="true" />
                    <asp:RadioButton ID="RadioButton4" runat="server" GroupName="Order2" Text="降序" />
                </td>
            </tr>
            <tr>
                <td colspan="2" align="center">
                    <input type="button" id="butSubmit" runat="server" value="保存" causesvalidation="false" />
                    <input type="button" id="butDel" runat="server" value="删除" causesvalidation="false" />
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
