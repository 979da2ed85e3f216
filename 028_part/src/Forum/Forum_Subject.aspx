<%@ Page Language="C#" AutoEventWireup="false" EnableEventValidation="false" Inherits="Forum_Subject" %>
<%@ Register Src="~/Forum/Forum_Head.ascx" TagPrefix="uc" TagName="Head" %>
<%@ Register Src="~/Forum/Forum_Foot.ascx" TagPrefix="uc" TagName="Foot" %>
<%@ Register Src="~/HtmlEdit/EditControl.ascx" TagPrefix="uc" TagName="EditControl" %>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>主题</title>
    <script type="text/javascript">
        function AttachSubmit() { EditSave(); }
        function AJAXmainconternt(cid, suffix, seq) { document.getElementById("content").innerHTML = Forum_Subject.mainconternt(cid, suffix, seq).value; }
        function fGhzw(url, w, h) { window.open(url, "", "width=" + w + ",height=" + h); }
    </script>
    <script runat="server">
        // The topic's files, each with its 删除 (dell: the attachments, not the topic's own text).
        System.Data.DataTable AttList(long cid)
        {
            var cn = new GARRAVEXLibrary.GARRAVEX_UserConn().U_GetSqlDBconn();
            var list = new ZaltaTro.ClTo_G.Cls_GetFileList();
            list.CID = cid;
            try { return list.GetFileList(ref cn); } finally { cn.Close(); }
        }
    </script>
</head>
<body style="font-size:12px">
<form id="Form1" runat="server">
    <uc:Head ID="Forum_Head1" runat="server" />
    <asp:DataList ID="DataList_main" runat="server">
        <ItemTemplate>
            <b><%# Eval("subject") %></b> <%# Eval("Author") %> <%# GetMJ(System.Convert.ToInt32(Eval("MjID"))) %> <%# GetRe() %>
            <%# Exchange(0) %>
            <div id="content"></div><%# GetAtt(System.Convert.ToInt64(Eval("ID"))) %>
            <asp:Repeater ID="Atts" runat="server" DataSource='<%# AttList(System.Convert.ToInt64(Eval("ID"))) %>'>
                <ItemTemplate><%# Eval("subject") %> <%# dell(System.Convert.ToInt32(Eval("Sequence"))) %><br /></ItemTemplate>
            </asp:Repeater>
        </ItemTemplate>
    </asp:DataList>
    <asp:DataList ID="DataList_Att" runat="server">
        <ItemTemplate><%# Eval("Author") %> <%# Eval("Time") %><br /><%# Cstring(System.Convert.ToInt64(Eval("ID"))) %></ItemTemplate>
    </asp:DataList>
    <asp:Label ID="PageMeg" runat="server" /> <asp:Label ID="PageText" runat="server" />
    <br />回复给 <input type="text" id="Text1" runat="server" /> <input type="checkbox" id="Checkbox1" runat="server" />隐藏身份
    <input type="hidden" id="Hidden1" runat="server" />
    <uc:EditControl ID="EditControl1" runat="server" />
    <input type="button" id="Submit1" runat="server" value="发表评论" />
    <uc:Foot ID="Forum_Foot1" runat="server" />
</form>
</body>
</html>
