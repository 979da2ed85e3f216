/*
 * Handles a recycle-bin request on first load, reading an ID list and action from the request and
 * the credentials and connection from ClsPub. "Clear" passes only the first ID to
 * DrEdit.DrEatCatalog and reports -1. "Restore" runs RestoreRB for each ID and reports the
 * getCategory row count for the last restored node. The current user's cached tree view is then
 * dropped and the result is written out.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml.Linq;
using System.Data.SqlClient;
using GARRAVEX.DbFun;

public partial class File_RcyBinOP : System.Web.UI.Page
{
    protected string sv, db, svn, dbn, usr, psw, act;
    protected int uid;
    protected string cidlist;
    protected string[] cids;
    protected SqlConnection tempdbcon;
    protected ClsPub clpub;
    private void initPara()
    {
        cidlist = Request["CIDS"];
        // A missing CIDS leaves cidlist null, so Split throws here, before the try block; "5,7"
        // yields two IDs.
        cids = cidlist.Split(',');
        sv = Request["SV"];
        db = Request["DB"];
        act = Request["ACT"];

        usr = ClsPub.curName;
        psw = ClsPub.Password;
        svn = ClsPub.SV;
        dbn = ClsPub.DB;
        //assign connection
        clpub = new ClsPub();
        tempdbcon = clpub.cnQuatatix;
    }
    private void Page_Load(object sender, EventArgs e)
    {
        if (!this.Page.IsPostBack)
        {
            //输出设定
            Response.ContentType = "text/xml";
            initPara();
            int CatID = 0;
            int rslt = 0;
            int nodeID = 0;
            try
            {
                //get uid by usr and pswd
                uid = clpub.getDBUID(tempdbcon, usr, psw);
                if (act == "Clear")
                {
                    CatID = int.Parse(cids[0]);
                    DrEdit ed = new DrEdit();
                    ed.DrEatCatalog(Convert.ToInt64(cids[0]));
                    rslt = -1;

                }
                else if (act == "Restore")
                {
                    foreach (string id in cids)
                    {
                        CatID = int.Parse(id);
                        // The first cell of RestoreRB's first row is taken as the restored node's
                        // ID.
                        nodeID = Convert.ToInt32(clpub.RestoreRB(tempdbcon, uid, psw, CatID).Rows[0][0]);
                        // Each pass overwrites rslt, so only the last ID's count is written out.
                        rslt = clpub.getCategory(tempdbcon, uid, psw, nodeID, 0).Rows.Count;
                    }
                }
                if (Cache[ClsPub.curUID + "'s TreeView"] != null)
                {
                    Cache.Remove(ClsPub.curUID + "'s TreeView");
                }
            }
            catch (Exception ee)
            {
                Response.Write(rslt);
            }
            finally
            {
                // Runs whether or not the action throws.
                tempdbcon.Close();
            }
            Response.Write(rslt);
        }
    }

    protected override void OnInit(EventArgs e)
    {
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent()
    {
        this.Load += new EventHandler(Page_Load);
    }

}
