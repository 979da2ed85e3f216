<%@ Page Language="C#" AutoEventWireup="false" Inherits="GeogMap_ShowMap" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>地图</title>
    <style type="text/css">
        .point { position:absolute; color:#0000ff; font-size:12px; white-space:nowrap; margin:-6px 0 0 -4px; }
        .found { color:#ff0000; font-weight:bold; }
    </style>
</head>
<body style="font-size:12px">
    <form id="form1" runat="server">
        <div><asp:Label ID="MapName" runat="server" /></div>
        <%-- A click on the picture is the new marker's place for 201's 添加标记 (its MapClick), where 201 frames it. --%>
        <div style="position:relative">
            <img id="MapImg" runat="server" alt="" onclick="if (parent.MapClick) parent.MapClick(event)" />
            <asp:Repeater ID="Points" runat="server">
                <ItemTemplate><span id="Point<%# Eval("PointId") %>" class="point<%# System.Convert.ToInt32(Eval("PointId")) == PointId ? " found" : "" %>" style="left:<%# Eval("PointX") %>px;top:<%# Eval("PointY") %>px" title="<%# HttpUtility.HtmlAttributeEncode(Eval("GeogStr").ToString()) %>">&#9679;<%# System.Convert.ToInt32(Eval("ShowMode")) == 1 ? HttpUtility.HtmlEncode(Eval("GeogStr").ToString()) : "" %></span></ItemTemplate>
            </asp:Repeater>
        </div>
    </form>
</body>
</html>
