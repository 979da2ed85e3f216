/*
 * Code-behind for a page that creates, edits or deletes a catalog category, driven by query-string
 * values. On a first request with action=show it fills the form from the catalog row for CID and
 * hides the delete and update buttons when the user lacks those rights. Add resolves a parent ID,
 * copies MjID from that parent's row and saves a new category. Upd and Del change the row named by
 * CID. Each data method and rights check fetches a connection from uc into the shared cnn field
 * and closes it before returning.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class TWInfoManagement_AddClass : System.Web.UI.Page
{
    /// <summary>
    /// Supplies the connection, the server and database names and the current user's identity used
    /// throughout the page.
    /// </summary>
    GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
    protected void Page_Load(object sender, EventArgs e)
    {
        string doAction = Request.QueryString["action"];
        // Loading only when the page is not a postback keeps Page_Load from overwriting what the
        // user typed before Add or Upd runs.
        if (doAction == "show" && !this.Page.IsPostBack)
        {
            show();
            if (!DelRight())
            {
                // The button is only hidden with CSS, so Del repeats the rights check on the
                // server.
                Button3.Style.Add("display", "none");
            }
            if (!UpdRight())
            {
                but_updEntrance.Style.Add("display", "none");
            }
        }
    }

    protected void Add(object sender, EventArgs e)
    {
        // A client-side "undefined" maps to kind 0, and an absent kind also gives 0, because
        // Convert.ToInt16 returns 0 for a null string.
        short ckind = Request.QueryString["kind"] != "undefined" ? Convert.ToInt16(Request.QueryString["kind"]) : Convert.ToInt16(0);
        // A missing CID also converts to 0, which triggers the lookup of a default parent ID
        // below.
        Int64 ToID = Convert.ToInt64(Request.QueryString["CID"]);
        if (ToID == 0)
        {
            GARRAVEX.System.GetQuatatix_Sys gss = new GARRAVEX.System.GetQuatatix_Sys();
            string PName = string.Empty;

            string curType = Request.QueryString["Type"].ToUpper();
            // The upper-cased Type picks which system parameter holds the default parent ID, so
            // "dw" and "DW" select the same one.
            switch (curType)
            {
                case "DW"://单位
                    PName = "mireMexTWInfoEid";
                    break;
                case "RY"://人员
                    PName = "mireMexTWInfoCid";
                    break;
                case "TS"://图书
                    PName = "mireMexTWInfoTid";
                    break;
                case "RP"://定版件
                    PName = "mireMexTWInfoRid";
                    break;
            }
            ToID = Convert.ToInt64(gss.GetSysPara(uc.SerSVName, uc.SerDBName, PName));
        }
        SqlConnection cnn = new SqlConnection();
        cnn = uc.GetSqlDBconn();

        GARRAVEX.Catalog.CatalogBase cor = new GARRAVEX.Catalog.CatalogBase();
        // The parent's row supplies the new category's MjID, so at least one row must come back or
        // Rows[0] throws.
        DataTable dt = cor.GetCatalog(ToID);

        GARRAVEX.Catalog.AddCategory act = new GARRAVEX.Catalog.AddCategory();
        act.AC_Category.ToID = ToID;
        act.AC_Category.CategoryName = Request["txt_subject"];
        act.AC_Category.CategoryTag = Request["txt_tag"];
        act.AC_Category.Description = Request["txt_desc"];
        act.AC_Category.CategorySuffix = "#Category";
        act.AC_Category.Author = ClsPub.curCName;
        act.AC_Category.Kind = ckind;
        act.AC_Author = ClsPub.curCName;
        act.AC_Category.QZH = string.Empty;
        act.AC_Category.ArchiveNO = string.Empty;
        act.AC_Category.MjID = Convert.ToInt16(dt.Rows[0]["MjID"]);
        act.AC_Category.Operation = "新建类型";
        // The shared connection is passed by ref and closed right after the insert.
        act.AC_Category.AddCategory(ref cnn);
        cnn.Close();

        // After the page reloads, the client-side pageClose function runs.
        Page.ClientScript.RegisterStartupScript(this.GetType(), "AddClass", "<script>pageClose();</script>");
    }

    protected void show()
    {
        Int64 ID = Convert.ToInt64(Request.QueryString["CID"]);
        GARRAVEX.Catalog.CatalogBase cb = new GARRAVEX.Catalog.CatalogBase();
        DataTable dt = new DataTable();
        dt = cb.GetCatalog(ID);

        txt_subject.Value = Convert.ToString(dt.Rows[0]["Subject"]);
        txt_tag.Value = Convert.ToString(dt.Rows[0]["Tag"]);
        txt_desc.Value = Convert.ToString(dt.Rows[0]["Description"]);
    }

    protected void Upd(object sender, EventArgs e)
    {
        // Upd reuses the page-level cnn field rather than a local connection.
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateCatalog uc_ctlog = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        Int64 ID = Convert.ToInt64(Request.QueryString["CID"]);

        GARRAVEX.Catalog.CatalogBase cb = new GARRAVEX.Catalog.CatalogBase();
        DataTable dt = new DataTable();
        // The existing row is read only so that its MjID is carried over unchanged into the
        // update.
        dt = cb.GetCatalog(ID);

        uc_ctlog.Subject = Request["txt_subject"];
        uc_ctlog.Tag = Request["txt_tag"];
        uc_ctlog.Description = Request["txt_desc"];
        uc_ctlog.FLH = string.Empty;
        uc_ctlog.Author = uc.UserCName;
        uc_ctlog.CID = ID;
        uc_ctlog.Emergency = "普通";
        uc_ctlog.MjID = Convert.ToInt16(dt.Rows[0]["MjID"]);
        uc_ctlog.OperationUid = uc.UserUID;
        uc_ctlog.Password = uc.UserPsw;
        uc_ctlog.UpdateCatalog(ref cnn);
        cnn.Close();

        Page.ClientScript.RegisterStartupScript(this.GetType(), "UpdClass", "<script>updFinish();</script>");
    }

    protected void Del(object sender, EventArgs e)
    {
        // Returning quietly means an unauthorized postback does nothing and sends no completion
        // script.
        if (!DelRight())
        {
            return;
        }
        Int64 ID = Convert.ToInt64(Request.QueryString["CID"]);
        GARRAVEX.DbFun.DrEdit de = new GARRAVEX.DbFun.DrEdit();
        de.DrDelCatalog(ID);

        Page.ClientScript.RegisterStartupScript(this.GetType(), "DelClass", "<script>delFinish();</script>");
    }

    public bool AddRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        // Each rights method performs its own database round trip for CID, so showing the form
        // costs two lookups.
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);
        cnn.Close();
        return gr.CanNewFile;
    }
    public bool DelRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);
        cnn.Close();
        return gr.CanDelFile;
    }
    public bool UpdRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);
        cnn.Close();
        return gr.CanWrite;
    }

    /// <summary>
    /// Each method reassigns this field before use, so no open connection is carried from one call
    /// to the next.
    /// </summary>
    SqlConnection cnn;
}
