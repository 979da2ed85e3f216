<%@ Page Language="C#" AutoEventWireup="false" Inherits="Property_Card_MuDy" %>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自定义显示方式</title>
    <script type="text/javascript">
        // Another kind of entry: the frame's form posts it as sItem (Card_MuFr shows that kind's display set).
        // (The radio's onclick is written on the span around it and its label.)
        function rbclick(rb) {
            if (rb.tagName != "INPUT") rb = rb.getElementsByTagName("input")[0];
            document.getElementById("Labwhich").innerHTML = rb.nextSibling ? rb.nextSibling.innerHTML : rb.id;
            var d = document.getElementById("iframeDy").contentWindow.document;
            d.getElementById("sItem").value = rb.id;
            d.forms[0].submit();
        }
    </script>
</head>
<body>
    <form id="frmMuDy" runat="server">
        <table width="100%">
            <tr><td>分类路径：</td><td id="tdPath" runat="server"></td></tr>
            <tr><td>显示方式：<asp:Label ID="Labwhich" runat="server" /></td>
                <td><asp:RadioButton ID="Rb_file" runat="server" GroupName="RbDy" Text="文件" />
                    <asp:RadioButton ID="Rb_Archive" runat="server" GroupName="RbDy" Text="文档归档" />
                    <asp:RadioButton ID="Rb_folder" runat="server" GroupName="RbDy" Text="文件夹" />
                    <asp:RadioButton ID="Rb_catelog" runat="server" GroupName="RbDy" Text="制表" /></td></tr>
            <tr><td id="TD1" runat="server" colspan="2"></td></tr>
        </table>
    </form>
</body>
</html>
