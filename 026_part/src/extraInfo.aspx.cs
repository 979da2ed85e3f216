/*
 * Code-behind for a page that shows extra information for the record whose ID comes from the CID
 * query-string value. On load it hides the span_opr area when the user lacks the new-file right.
 * The right checks and the delete each open a connection from the shared UserConn object into the
 * cnn field, pass it by reference to a helper object, then close it.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using ZaltaTro;

public partial class TWInfoManagement_PropertyList_extraInfo : System.Web.UI.Page
{
    private SqlConnection cnn;
    public string sv;
    public string db;
    GARRAVEX.UserConn.UserConn uc = new ZaltaTro.GARRAVEX.UserConn.UserConn();
    protected void Page_Load(object sender, EventArgs e)
    {
        Ajax.Utility.RegisterTypeForAjax(typeof(TWInfoManagement_PropertyList_extraInfo));
        sv = uc.SerSVName;
        db = uc.SerDBName;
        // A missing CID converts to 0, while non-numeric text throws FormatException.
        int CID = Convert.ToInt32(Request.QueryString["CID"]);

        if (!this.AddExtRight(CID))
        {
            span_opr.Style.Add("display", "none");
        }
    }

    /// <summary>
    /// Ajax-callable with read-write session access, so uc can read the session user.
    /// </summary>
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void Del_Ext(long CID, short seq)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_D.Cls_DelFile_Ext_No _DelFile_Ext_No = new ZaltaTro.ClTo_D.Cls_DelFile_Ext_No();
        _DelFile_Ext_No.CID = CID;
        _DelFile_Ext_No.Sequence = seq;
        // The delete runs under the current user's ID and password.
        _DelFile_Ext_No.OperationUid = uc.UserUID;
        _DelFile_Ext_No.Password = uc.UserPsw;
        _DelFile_Ext_No.DelFile_Ext_No(ref cnn);
        cnn.Close();
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public bool AddExtRight(int CID)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight _GetRight = new ZaltaTro.ClTo_G.Cls_GetRight();
        _GetRight.ID = CID;
        _GetRight.GetRight(ref cnn);
        cnn.Close();
        return _GetRight.CanNewFile;
    }
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public bool DelExtRight(int CID)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight _GetRight = new ZaltaTro.ClTo_G.Cls_GetRight();
        _GetRight.ID = CID;
        _GetRight.GetRight(ref cnn);
        cnn.Close();
        return _GetRight.CanDelFile;
    }
    /// <summary>
    /// Has no AjaxMethod attribute, so the browser cannot call it.
    /// </summary>
    public bool UpdExtRight(int CID)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight _GetRight = new ZaltaTro.ClTo_G.Cls_GetRight();
        _GetRight.ID = CID;
        _GetRight.GetRight(ref cnn);
        cnn.Close();
        return _GetRight.CanWrite;
    }
}
