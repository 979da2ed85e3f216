<%@ Page Language="C#" Inherits="ChatNew_Def_top" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><style type="text/css">body { font-size: 12px; margin: 2px; }</style></head>
<body>
    <form id="form1" runat="server">
        <span id="UserName" runat="server"></span> <span id="UserZW" runat="server"></span>
        <span id="span_Madmin" runat="server"></span><span id="use_menu" runat="server"></span>
    </form>
</body>
</html>
