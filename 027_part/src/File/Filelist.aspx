<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_Filelist" %>
<%@ Register TagPrefix="uc1" TagName="Find" Src="Find.ascx" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>文件列表</title>
    <script type="text/javascript">
        // A folder of the list opens its own list, a file its content (the subject's link).
        function openfile(sv, db, cid, suf, win, mode, para) {
            if (suf.charAt(0) == "#") location.href = "FileList.aspx?SV=" + encodeURIComponent(sv) + "&DB=" + encodeURIComponent(db) + "&CID=" + cid;
            else window.open("readfile.aspx?CID=" + cid, "_blank");
        }
        // The header's check box: every entry's box on, or (with reverseCheck after it) off.
        function allCheck() {
            var boxes = document.getElementsByName("CKB");
            for (var i = 0; i < boxes.length; i++) boxes[i].checked = true;
        }
        function reverseCheck() {
            var boxes = document.getElementsByName("CKB");
            for (var i = 0; i < boxes.length; i++) boxes[i].checked = !boxes[i].checked;
        }
        function callDialog1(url, w, h) {
            window.open(url, "_blank", "width=" + w + ",height=" + h + ",resizable=yes");
        }
    </script>
</head>
<body>
    <form id="FileList" runat="server">
        <table width="100%">
            <tr id="CategoryPicTR" runat="server"><td><b><asp:Label ID="Cat_Name" runat="server" /></b></td></tr>
            <tr><td><b><asp:Label ID="fileTitle" runat="server" /></b> <asp:Label ID="path" runat="server" /></td></tr>
            <tr><td><uc1:Find ID="Find1" runat="server" />
                <asp:HyperLink ID="BatchUp" runat="server" NavigateUrl="#">批量修改</asp:HyperLink>
                <asp:LinkButton ID="LinkButton_Return" runat="server">返回上级</asp:LinkButton></td></tr>
        </table>
        <asp:DataGrid ID="DataList_File" runat="server" Width="100%" />
        <div>
            <asp:Label ID="Page_Logo" runat="server" />
            <asp:Label ID="Data_Count" runat="server" />
            第<input type="text" id="PageNo" runat="server" size="3" />页/共<asp:Label ID="Page_Count" runat="server" />页
            <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="PageNo" ValidationExpression="\d+" ErrorMessage="请输入页码" />
            <asp:LinkButton ID="LinkButton5" runat="server">转到</asp:LinkButton>
        </div>
        <input type="hidden" id="RecordCount" runat="server" />
        <input type="hidden" id="AddFlag" runat="server" value="0" />
    </form>
</body>
</html>
