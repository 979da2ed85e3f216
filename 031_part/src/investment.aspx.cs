/*
 * Hides the operation span on load unless the caller has the create right for the record whose id
 * comes from the CID query value, and exposes an Ajax method that returns a DataTable from
 * Cls_DwtzInfo for a given CID. Each method opens its own connection through uc, passes it to a
 * helper, closes it, and returns one result. The shared cnn field is reassigned on every call.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using static ZaltaTro.ClTo_D;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_G;

public partial class TWInfoManagement_investment : System.Web.UI.Page
{
    GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
    SqlConnection cnn;

    protected void Page_Load(object sender, EventArgs e)
    {
        // Registering the page type lets client script call DTTzInfo.
        Ajax.Utility.RegisterTypeForAjax(typeof(TWInfoManagement_investment));
        if (!AddRight())
        {
            span_opr.Style.Add("display", "none");
        }
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.Read)]
    public DataTable DTTzInfo(long CID)
    {
        cnn = uc.GetSqlDBconn();
        Cls_DwtzInfo dwtzinfo = new Cls_DwtzInfo();
        dwtzinfo.CID = CID;
        dwtzinfo.TzDate = DateTime.Now;
        dwtzinfo.OperationUid = uc.UserUID;
        dwtzinfo.Password = uc.UserPsw;
        dwtzinfo.Operation = "GetCID";
        // The connection is passed by ref, so the helper may replace it; whatever cnn holds
        // afterwards is what gets closed.
        DataTable DT1= dwtzinfo.DwtzInfo(ref cnn);
        cnn.Close();
        return DT1;
    }

    public bool AddRight()
    {
        cnn = uc.GetSqlDBconn();
        Cls_GetRight cgr = new Cls_GetRight();
        // Convert.ToInt32 returns 0 when CID is absent from the query string and throws on
        // non-numeric text.
        cgr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        cgr.GetRight(ref cnn);
        cnn.Close();
        
        return cgr.CanNewFile;
    }
    public bool DelRight()
    {
        cnn = uc.GetSqlDBconn();
        Cls_GetRight cgr = new Cls_GetRight();
        cgr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        cgr.GetRight(ref cnn);
        cnn.Close();

        return cgr.CanDelFile;
    }
    public bool UpdRight()
    {
        cnn = uc.GetSqlDBconn();
        Cls_GetRight cgr = new Cls_GetRight();
        cgr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        cgr.GetRight(ref cnn);
        cnn.Close();

        return cgr.CanWrite;
    }
}
