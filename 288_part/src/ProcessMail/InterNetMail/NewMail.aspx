<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_InterNetMail_NewMail" ValidateRequest="false" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>写 Internet 邮件</title>
    <script type="text/javascript">
        // 发送: the letter's text goes with the form as TxtBox (read by the page as the mail's HTML body).
        function setTextValue() { }
        function AddAttach() {
            var d = document.createElement("div"); d.innerHTML = "<input type='file' name='File" + Date.now() + "' />";
            document.getElementById("Attachs").appendChild(d);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server" enctype="multipart/form-data">
        <table>
            <tr><td>存入</td><td><input type="text" id="path" runat="server" readonly /></td></tr>
            <tr><td><a href="#" onclick="window.open('UserList.aspx', 'UserList', 'width=320,height=480'); return false;">收件人</a></td>
                <td><input type="text" id="Mailto" runat="server" size="60" /></td></tr>
            <tr><td>抄送</td><td><input type="text" id="CC" runat="server" size="60" /></td></tr>
            <tr><td>密送</td><td><input type="text" id="BC" runat="server" size="60" /></td></tr>
            <tr><td>主题</td><td><input type="text" id="Subject" runat="server" size="60" /></td></tr>
            <tr><td>作者</td><td><input type="text" id="Author" runat="server" /> 日期 <input type="text" id="FileDate" runat="server" /></td></tr>
            <tr><td>标签</td><td><input type="text" id="Tag" runat="server" /><input type="hidden" id="Type" runat="server" /></td></tr>
            <tr><td>密级</td><td><select id="MjID" runat="server"></select> 缓急 <select id="Emy" runat="server"></select></td></tr>
            <tr><td>摘要</td><td><textarea id="Description" runat="server"></textarea></td></tr>
            <tr><td>正文</td><td><textarea id="TxtBox" runat="server" cols="70" rows="12"></textarea></td></tr>
            <tr><td><a href="#" onclick="AddAttach(); return false;">附件</a></td><td id="Attachs"><input type="file" name="File0" /></td></tr>
        </table>
        <input type="submit" id="ImageButton1" runat="server" value="发送" />
        <asp:Label ID="JavaScript" runat="server" />
    </form>
</body>
</html>
