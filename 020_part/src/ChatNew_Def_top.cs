/*
 * Fills the page header with the current user's name and a DRZW value read through Cls_GetRegUser,
 * and sets both only on the first, non-postback request.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using GARRAVEX.UserConn;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;

public class ChatNew_Def_top : System.Web.UI.Page
{
    protected HtmlGenericControl span_Madmin;
    protected HtmlGenericControl use_menu;
    protected HtmlGenericControl UserName;
    protected HtmlGenericControl UserZW;
    protected HtmlForm form1;
    public int muid ;
    protected void Page_Load(object sender, EventArgs e)
    {
        // muid is refreshed on every request, postbacks included, unlike the header text.
        muid =ClsPub.OperationUid;
        if (Page.IsPostBack == false)
        {
            // Postbacks skip this, so no database read happens on them.
            GetUNameZw();
        }
    }
    protected void GetUNameZw()
    {

        UserConn uc = new UserConn();

     
        SqlConnection conn = uc.GetSqlDBconn(ClsPub.curSV, ClsPub.curDB);
        UserName.InnerText = ClsPub.curCName;//获取对于用户名

        ZaltaTro.ClTo_G.Cls_GetRegUser GetRegUser = new Cls_GetRegUser();

        DataTable dt_GetRegUser = GetRegUser.GetRegUser(ref  conn);
        // Each row with a non-empty DRZW overwrites UserZW, so the last such row wins; with none,
        // UserZW keeps its markup text.
        foreach (DataRow dr in dt_GetRegUser.Rows)
        {
            if (string.Empty != dr["DRZW"].ToString())
            {
                UserZW.InnerText = dr["DRZW"].ToString();
            }

        }
        conn.Close();
    }
}
