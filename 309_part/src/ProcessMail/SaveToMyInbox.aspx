<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_SaveToMyInbox" %>
<html>
<head id="Head1" runat="server"><title>保存到我的文件</title>
<script type="text/javascript">
    function closeWin() { if (window.parent != window && window.parent.closeWin) window.parent.closeWin(); else window.close(); }
</script>
</head>
<body>
<form id="form1" runat="server">
<asp:Button ID="button" runat="server" Text="保存到我的文件" />
</form>
</body>
</html>
