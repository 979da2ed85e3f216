<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_AutoTier_Sequence" EnableEventValidation="false" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自动排序</title>
    <base target="_self" />
</head>
<body style="font-size: 12px">
    <form id="FORM1" runat="server">
        <div>排序: <%= HttpUtility.HtmlEncode(Path) %></div>
        <table>
            <tr><td><input type="checkbox" id="Checkbox1" runat="server" checked="true" />第一排序</td>
                <td><select id="Select1" runat="server"><option value="Subject">题名</option><option value="FileDate">日期</option>
                    <option value="ArchiveNo">档号</option><option value="FileNO">文号</option><option value="Author">责任者</option></select></td>
                <td><input type="radio" id="Radio1" name="Order1" runat="server" checked="true" />升序
                    <input type="radio" id="Radio2" name="Order1" runat="server" />降序</td></tr>
            <tr><td><input type="checkbox" id="Checkbox2" runat="server" />第二排序</td>
                <td><select id="Select2" runat="server"><option value="FileDate">日期</option><option value="Subject">题名</option>
                    <option value="ArchiveNo">档号</option><option value="FileNO">文号</option><option value="Author">责任者</option></select></td>
                <td><input type="radio" id="Radio3" name="Order2" runat="server" checked="true" />升序
                    <input type="radio" id="Radio4" name="Order2" runat="server" />降序</td></tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="window.close()" />
    </form>
</body>
</html>
