<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_mireMexAddCategory" %>
<script runat="server">
    // The kinds are disabled but the one the dialog is opened for (SetValue, on the first load only): set here, where the
    // view state keeps them, so that the page written again (an empty or a duplicate number) still posts the kind chosen.
    protected override void OnInit(EventArgs e) { base.OnInit(e); if (!IsPostBack) Radio1.Disabled = Radio2.Disabled = Radio3.Disabled = Radio4.Disabled = true; }
</script>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>新建</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3><asp:Label ID="Text_H" runat="server" Text="新建" /></h3>
        <div>位置: <asp:Label ID="Path" runat="server" /></div>
        <table cellpadding="3">
            <tr>
                <td>类别</td>
                <td>
                    <input type="radio" id="Radio1" name="Suffix" value="#OrgCategory" runat="server" />大类
                    <input type="radio" id="Radio2" name="Suffix" value="#Category" runat="server" />类
                    <input type="radio" id="Radio3" name="Suffix" value="#Folder" runat="server" />文件夹
                    <input type="radio" id="Radio4" name="Suffix" value="#Archive" runat="server" />档案
                </td>
            </tr>
            <tr>
                <td>关系</td>
                <td>
                    <input type="radio" id="Radio7" name="Rela" value=" | # * " runat="server" checked="true" />一般
                    <input type="radio" id="Radio5" name="Rela" value="1 | # * " runat="server" />关系1
                    <input type="radio" id="Radio6" name="Rela" value="2 | # * " runat="server" />关系2
                    <input type="radio" id="Org" name="Rela" value="Org" runat="server" />组织
                    <input type="radio" id="InfoBox" name="Rela" value="InfoBox" runat="server" />信息保管箱
                    <input type="radio" id="HSearch" name="Rela" value="HSearch" runat="server" />保存的查询
                    用户 <input type="text" id="Text1" runat="server" />
                </td>
            </tr>
            <tr>
                <td>类型</td>
                <td>
                    <input type="radio" id="Radio8" name="Mode" value="0" runat="server" checked="true" />基本
                    <input type="radio" id="Radio9" name="Mode" value="50" runat="server" />档案
                    <input type="radio" id="Radio10" name="Mode" value="1" runat="server" />人员
                    <input type="radio" id="Radio11" name="Mode" value="2" runat="server" />单位
                    <input type="radio" id="Radio12" name="Mode" value="3" runat="server" />资产
                    <input type="radio" id="Radio13" name="Mode" value="4" runat="server" />物品
                </td>
            </tr>
            <tr><td>名称</td><td><input type="text" id="Subject" runat="server" /></td></tr>
            <tr>
                <td>序号</td>
                <td>
                    <input type="text" id="txtCategory_No" value="0" runat="server" />
                    <asp:RangeValidator ID="RVal_CaNo" runat="server" ControlToValidate="txtCategory_No" Type="Integer"
                        MinimumValue="0" MaximumValue="32767" ErrorMessage="序号为0至32767的整数" Display="Dynamic" />
                </td>
            </tr>
            <tr id="Axn" runat="server"><td>档号</td><td><input type="text" id="ArchiveNO" runat="server" /></td></tr>
            <tr>
                <td colspan="2" align="center">
                    <input type="submit" id="SubMit_B" value="确定" runat="server" />
                    <asp:LinkButton ID="LinkButton1" runat="server" Text="" />
                </td>
            </tr>
        </table>
    </form>
    <%-- The duplicate number's confirm clicks the button once the form and the hidden fields and scripts after it are
         written; shown for that answer only. --%>
    <asp:Label ID="Js" runat="server" EnableViewState="false" />
</body>
</html>
