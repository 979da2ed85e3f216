<%@ Page Language="C#" %>
<%-- 028 Forum_Subject's 删除 beside an attachment opens ../dele.aspx?SV=&DB=&deltype=DelAtt&BatchID=0&Sequence=&itemID=, which no
     part holds: DelAtt deletes extra Sequence of entry itemID (ZaltaTro's Cls_DelFile_Ext_No), then goes back to the page the
     user came from (Session "url", which 028 sets). --%>
<script runat="server">
    void Page_Load(object sender, EventArgs e)
    {
        new LoginAnyone().CheckLogin(Request.QueryString["SV"], Request.QueryString["DB"]);
        if (Request.QueryString["deltype"] == "DelAtt")
        {
            var u = new GARRAVEXLibrary.GARRAVEX_UserConn();
            var cn = u.U_GetSqlDBconn();
            var del = new ZaltaTro.ClTo_D.Cls_DelFile_Ext_No();
            del.CID = Convert.ToInt64(Request.QueryString["itemID"]);
            del.Sequence = Convert.ToInt16(Request.QueryString["Sequence"]);
            try { del.DelFile_Ext_No(ref cn); } finally { cn.Close(); }
        }
        Response.Redirect(Session["url"] != null ? Session["url"].ToString() : "Forum/Forum_Main.aspx");
    }
</script>
