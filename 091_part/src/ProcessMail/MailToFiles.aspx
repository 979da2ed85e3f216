<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_MailToFiles" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>邮件转为文件</title>
    <script type="text/javascript">
        // The dialog frame's function where the page is its own parent.
        function closeWin() { window.close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <p>将本批次的附件转为该文件的附件?</p>
        <asp:Button ID="Button1" runat="server" Text="确定" />
        <input type="button" value="取消" onclick="closeWin();" />
    </form>
</body>
</html>
