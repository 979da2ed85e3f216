<%@ Page Language="C#" %>
<%@ Register Src="~/Control/MisTree/MisTreeView.ascx" TagPrefix="uc" TagName="MisTreeView" %>
<%@ Register Src="~/Forum/Forum_Head.ascx" TagPrefix="uc" TagName="Forum_Head" %>
<%-- The forum's home, which manage.aspx (MisForum), the top bar's 论坛中心, 238's 返回论坛首页 and 266's return after posting open
     and no part holds: the forum's head (238) and its boards, the categories under the folder the system parameter gBbsID names;
     a board opens its topics (207). --%>
<script runat="server">
    void Page_Load(object sender, EventArgs e)
    {
        var cn = new GARRAVEX.UserConn.UserConn().GetSqlDBconn();
        try { Boards.TopId = Convert.ToInt64(ClsPub.getSysP(cn, "gBbsID")); } finally { cn.Close(); }
    }
</script>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>论坛</title>
</head>
<body>
    <form id="Form1" runat="server">
        <uc:Forum_Head ID="Forum_Head1" runat="server" />
        <uc:MisTreeView ID="Boards" runat="server" JavaScript="location.href = 'Forum_SubMain.aspx?CID=' + el.id;" />
    </form>
</body>
</html>
