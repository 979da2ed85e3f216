<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_tjxinxi" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>统计</title>
    <script type="text/javascript">
        function Setdisabled() {
            var off = !document.getElementById("RadioButton5").checked;
            document.getElementById("TextBox1").disabled = off;
            document.getElementById("Text2").disabled = off;
            document.getElementById("Text3").disabled = off;
        }
        // 打印: the choices above, as 047's print page (PropertyTest/oX_Print.aspx) reads them.
        function PrintTotal() {
            var v = function (id) { return encodeURIComponent(document.getElementById(id).value); };
            window.open("../PropertyTest/oX_Print.aspx" + location.search + "&TP=" + (document.getElementById("RadioButton1").checked ? "RadioButton1" : "RadioButton2") +
                "&TM=" + (document.getElementById("RadioButton3").checked ? "RadioButton3" : document.getElementById("RadioButton4").checked ? "RadioButton4" : "RadioButton5") +
                "&TextBox1=" + v("TextBox1") + "&Text2=" + v("Text2") + "&Text3=" + v("Text3"));
        }
    </script>
</head>
<body onload="Setdisabled()">
    <form id="osForm" runat="server">
        <h3><asp:Label ID="Subject" runat="server" /></h3>
        <table cellpadding="3">
            <tr><td>子类目</td><td><asp:Label ID="CategoryCounts" runat="server" /></td></tr>
            <tr><td>档案盒</td><td><asp:Label ID="CategoryCount" runat="server" /></td></tr>
            <tr><td>案卷</td><td><asp:Label ID="FolderCount" runat="server" /></td></tr>
            <tr><td>文件</td><td><asp:Label ID="ArchiveCount" runat="server" /></td></tr>
            <tr><td>附属文件</td><td><asp:Label ID="FileCount" runat="server" /></td></tr>
            <tr><td>页数</td><td><asp:Label ID="Pages" runat="server" /></td></tr>
            <tr><td>大小</td><td><asp:Label ID="Size" runat="server" /></td></tr>
            <tr><td id="TDdv" runat="server" colspan="2"></td></tr>
        </table>
        <div>统计类型:
            <asp:RadioButton ID="RadioButton1" runat="server" GroupName="TP" Text="目录" Checked="true" />
            <asp:RadioButton ID="RadioButton2" runat="server" GroupName="TP" Text="案卷" />
        </div>
        <div>统计方式:
            <asp:RadioButton ID="RadioButton3" runat="server" GroupName="TM" Text="保管期限" Checked="true" />
            <asp:RadioButton ID="RadioButton4" runat="server" GroupName="TM" Text="密级" />
            <asp:RadioButton ID="RadioButton5" runat="server" GroupName="TM" Text="创建者" />
        </div>
        <div>创建者 <asp:TextBox ID="TextBox1" runat="server" />
            日期 <input type="text" id="Text2" runat="server" /> 至 <input type="text" id="Text3" runat="server" />
            <asp:Button ID="Button1" runat="server" Text="统计" />
            <input type="button" value="打印" onclick="PrintTotal()" />
        </div>
        <h4><asp:Label ID="Label1" runat="server" /></h4>
        <asp:DataGrid ID="DataGrid1" runat="server">
            <Columns>
                <asp:TemplateColumn HeaderText="序号" />
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
