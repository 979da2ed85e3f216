<%@ Page Language="C#" Inherits="ChatNew_Default2" %>
<%@ Register Src="~/Control/UserTree/UserTree_chat.ascx" TagPrefix="uc" TagName="UserTree" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <style type="text/css">body { font-size: 12px; margin: 2px; }</style>
    <script type="text/javascript">
        // Users and groups not yet in room Mid (149's tree, _CheckUser "chatmember"), ticked and added (Button1); then the
        // member list that frames it (242) is sent again.
        function closeUTree() { if (parent != window) parent.document.getElementById("addframe").style.display = "none"; else window.close(); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <input type="hidden" id="CName" runat="server" /><input type="hidden" id="UsrId" runat="server" />
        <uc:UserTree ID="UserGTree_chat1" runat="server" />
        <input type="button" id="Button1" runat="server" value="确定" onserverclick="Button1_ServerClick1" />
        <input type="button" value="取消" onclick="closeUTree()" />
    </form>
</body>
</html>
