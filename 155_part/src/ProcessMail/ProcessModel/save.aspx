<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessModel_save" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>流程模板</title>
    <script type="text/javascript">
        // 使用人群: shared (共享, administrators only), a group's (its name typed) or one's own (本人).
        function SetProp(prop) {
            document.getElementById("Ower").value = prop == 0 ? "共享" : prop == 2 ? "本人" : "";
            document.getElementById("OwerImg").style.display = prop == 1 ? "" : "none";
            document.getElementById("AuthorImg").style.display = prop == 2 ? "none" : "";
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3><asp:Label ID="titleText" runat="server" /></h3>
        <table>
            <tr><td>模板名称:</td><td><input type="text" id="Name" runat="server" /></td></tr>
            <tr><td>标签:</td><td><input type="text" id="Tag" runat="server" /></td></tr>
            <tr><td>类型:</td><td>
                <input type="radio" id="Radio1" name="Prop" runat="server" onclick="SetProp(0)" />公共
                <input type="radio" id="Radio2" name="Prop" runat="server" onclick="SetProp(1)" />组
                <input type="radio" id="Radio3" name="Prop" runat="server" onclick="SetProp(2)" checked="true" />个人</td></tr>
            <tr><td>使用人群:</td><td><input type="text" id="Ower" runat="server" /> <img id="OwerImg" runat="server" alt="选择" style="display:none" /></td></tr>
            <tr><td>创建者:</td><td><input type="text" id="Author" runat="server" /> <img id="AuthorImg" runat="server" alt="选择" style="display:none" /></td></tr>
            <tr><td>说明:</td><td><input type="text" id="Des" runat="server" /></td></tr>
        </table>
        <table id="ProTab" runat="server" width="100%">
            <tr runat="server"><td runat="server"><iframe id="MailToList" runat="server" width="100%" height="200" frameborder="0"></iframe></td></tr>
        </table>
        <input type="submit" id="OK" runat="server" value="确定" />
        <input type="button" value="取消" onclick="window.close();" />
    </form>
</body>
</html>
