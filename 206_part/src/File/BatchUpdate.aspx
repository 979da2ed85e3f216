<%@ Page Language="C#" AutoEventWireup="false" Inherits="BatchUpDateFrom" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>批量修改</title>
    <script type="text/javascript">
        // The list that opened the dialog (window.open where no modal dialog is).
        if (!window.dialogArguments) window.dialogArguments = window.opener;
        // Before the post: the IDs of the opener's entries (CKB: the checked, the unchecked or all of them),
        // and for the secret level and the retention period the names picked in the lists as old and new text.
        function SubmitPage() {
            var f = document.forms[0], boxes = window.dialogArguments ? window.dialogArguments.document.getElementsByName("CKB") : [], ids = [];
            for (var i = 0; i < boxes.length; i++)
                if (f.AllCh.checked || boxes[i].checked == f.CHed.checked) ids.push(boxes[i].value);
            f.CKBs.value = ids.join(",");
            if (f.MjID.checked) { f.OldText.value = f.MJOld.value; f.NewText.value = f.MJNew.value; }
            if (f.BGQX.checked) { f.OldText.value = f.GDBHOld.value; f.NewText.value = f.GDBHNew.value; }
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <input type="hidden" id="CKBs" runat="server" />
        <p>修改项:
            <input type="radio" id="Subject" name="RadioGroup" runat="server" checked />题名
            <input type="radio" id="ArchiveNO" name="RadioGroup" runat="server" />档号
            <input type="radio" id="QZH" name="RadioGroup" runat="server" />全宗号
            <input type="radio" id="Tag" name="RadioGroup" runat="server" />编号
            <input type="radio" id="GeogID" name="RadioGroup" runat="server" />地区
            <input type="radio" id="Author" name="RadioGroup" runat="server" />责任者
            <input type="radio" id="ZTC" name="RadioGroup" runat="server" />主题词
            <input type="radio" id="FileDate" name="RadioGroup" runat="server" />日期
            <input type="radio" id="FLH" name="RadioGroup" runat="server" />分类号
            <input type="radio" id="GDBH" name="RadioGroup" runat="server" />归档编号
            <input type="radio" id="Description" name="RadioGroup" runat="server" />描述
            <input type="radio" id="MjID" name="RadioGroup" runat="server" />密级
            <input type="radio" id="BGQX" name="RadioGroup" runat="server" />保管期限</p>
        <p>原内容: <input type="text" id="OldText" runat="server" /> 密级 <select id="MJOld" runat="server" /> 保管期限 <select id="GDBHOld" runat="server" /></p>
        <p>新内容: <input type="text" id="NewText" runat="server" /> 密级 <select id="MJNew" runat="server" /> 保管期限 <select id="GDBHNew" runat="server" /></p>
        <p><input type="radio" id="OverText" name="RemoveOrOver" runat="server" checked />整体替换
            <input type="radio" id="RemoveText" name="RemoveOrOver" runat="server" />替换所含内容</p>
        <p><input type="radio" id="CHed" name="ChRange" runat="server" checked />选中的
            <input type="radio" id="NoChed" name="ChRange" runat="server" />未选中的
            <input type="radio" id="AllCh" name="ChRange" runat="server" />全部</p>
        <asp:Button ID="SubMit" runat="server" Text="确定" />
    </form>
</body>
</html>
