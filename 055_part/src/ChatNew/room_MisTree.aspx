<%@ Page Language="C#" Inherits="ChatNew_room_MisTree" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<html>
<head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><style type="text/css">body { font-size: 12px; margin: 2px; }</style></head>
<body>
    <%-- The catalogue tree a room's filing picks its folder in (type roomgd: an archive category, into 123's Text_PID; setcid:
         a new entry for the room, into 058's form), framed by the page that asks. --%>
    <form id="form1" runat="server">
        <uc:MisTreeView ID="MisTreeView1" runat="server" />
    </form>
</body>
</html>
