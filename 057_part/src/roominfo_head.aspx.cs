/*
 * Code-behind for a meeting room header page. On load it reads the room id from the "r" query
 * value, fills in the room name, and hides or shows parts of the page based on the room's
 * description, its secrecy and access flags, and its end date. The page's Ajax methods let browser
 * script look up a room's catalog id and then that catalog's mode, date and path. ClearGdls lets
 * the room's owner clear the room's catalog link. The methods share no state, and each call builds
 * its own room and catalog helper objects.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class ChatNew_roominfo_head : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Registers this page type with the Ajax library so that the methods marked AjaxMethod
        // below can be called from the browser.
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_roominfo_head));
        // A missing "r" value gives 0, which is not -1, so it takes the existing-room branch. A
        // non-numeric value throws here. Only exactly -1 shows the new-room layout.
        int R = System.Convert.ToInt32(Request.QueryString["r"]);
        if (R!=-1)
        {
            Chat.ChatNew.MRoomInfo RoomInfoModel = new Chat.ChatNew.MRoomInfo();
            RoomInfoModel.MID = R;

            Chat.ChatNew.RoomOperate RoomInfoOperate = new Chat.ChatNew.RoomOperate();
            // GetRoomInfo fills the model it is given, keyed on MID, so MID must be set before
            // this call.
            RoomInfoOperate.GetRoomInfo(RoomInfoModel);

            span_rn.InnerText = RoomInfoModel.MName;


            // Rooms with this exact description hide delete, members and the css section, and
            // their record link runs roomrecord_person_a instead.
            if (RoomInfoModel.Description == "3Hmis系统会议")
            {
                span_del.Style.Add("display", "none");
                div_members.Style.Add("display", "none");
                div_css.Style.Add("display", "none");
                a_roomrecord.Attributes.Add("onclick", "roomrecord_person_a()");
            }
            else
            {

                // The member list is hidden only when both IsSecrets and AllowAnyOne are 0.
                if (RoomInfoModel.IsSecrets == 0 && RoomInfoModel.AllowAnyOne == 0)
                {
                    div_members.Style.Add("display", "none");
                }

                /**************判断会议是否过期*************/
                string strTodyDate, strEndDate;
                // Both times are written with whole seconds and parsed back, so fractional seconds
                // are dropped before they are compared.
                strTodyDate = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                strEndDate = Convert.ToDateTime(RoomInfoModel.EndDate).ToString("yyyy-MM-dd HH:mm:ss");
                // The comparison includes the end second itself. A room whose end time has not
                // passed hides delete, and a room past its end hides the css section.
                if (DateTime.Parse(strTodyDate) <= DateTime.Parse(strEndDate))
                {
                    span_del.Style.Add("display", "none");
                }
                else
                {
                    div_css.Style.Add("display", "none");
                }
            }
        }
        else
        {
            span_rn.InnerText = "新建会议";
            span_del.Style.Add("display", "none");
            // For a new room, the whole operations cell is hidden along with delete.
            td_opr.Style.Add("display", "none");
        }

    }

    /// <summary>
    /// Returns true only when the catalog's Mode is 50 or 51. The catalog lookup must return at
    /// least one row, or Rows[0] throws.
    /// </summary>
    public bool isGD(long CID)
    {
        GARRAVEX.Catalog.CatalogBase CatalogBaseModel = new GARRAVEX.Catalog.CatalogBase();
        DataTable DtCatalogBase = CatalogBaseModel.GetCatalog(CID);
        bool IsCV = false;
        int cMode = Convert.ToInt32(DtCatalogBase.Rows[0]["Mode"]);
        if ((cMode == 50) || (cMode == 51))
        {
            IsCV = true;
        }
        return IsCV;
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public int RoomInfoCID(int MID)
    {
        Chat.ChatNew.RoomOperate RoomInfoOperate = new Chat.ChatNew.RoomOperate();
        Chat.ChatNew.MRoomInfo RoomInfoModel = new Chat.ChatNew.MRoomInfo();
        RoomInfoModel.MID = MID;
        RoomInfoOperate.GetRoomInfo(RoomInfoModel);
        return RoomInfoModel.CID;
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public int CatalogMode(long CID)
    {
        GARRAVEX.Catalog.CatalogBase CatalogBaseModel = new GARRAVEX.Catalog.CatalogBase();
        DataTable DtCatalogBase = CatalogBaseModel.GetCatalog(CID);
        return Convert.ToInt32(DtCatalogBase.Rows[0]["Mode"]);
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public string GDInfo(long CID)
    {
        GARRAVEX.Catalog.CatalogBase CatalogBaseModel = new GARRAVEX.Catalog.CatalogBase();
        DataTable DtCatalogBase = CatalogBaseModel.GetCatalog(CID);
        // ToShortDateString formats the date in the server's current culture.
        string gDate = Convert.ToDateTime(DtCatalogBase.Rows[0]["FileDate"]).ToShortDateString();

        GARRAVEX.UserConn.UserConn UserConnClass = new GARRAVEX.UserConn.UserConn();
        System.Data.SqlClient.SqlConnection DBconn = new System.Data.SqlClient.SqlConnection();
        DBconn = UserConnClass.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetAllPath GetPath = new ZaltaTro.ClTo_G.Cls_GetAllPath();
        GetPath.CID = CID;
        string CPath = GetPath.GetAllPath(DBconn);
        DBconn.Close();
        // Returns the short date and the catalog path joined by a single comma.
        return gDate + "," + CPath;
    }


    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void ClearGdls(long CID,int MID)
    {
        Chat.ChatNew.MRoomInfo owner = new Chat.ChatNew.MRoomInfo();
        owner.MID = MID;
        new Chat.ChatNew.RoomOperate().GetRoomInfo(owner);
        // Returns silently unless the current user owns the room and the room is linked to this
        // CID.
        if (owner.MUID != ClsPub.curUID || owner.CID != CID) return;
        GARRAVEX.DbFun.DrEdit DrEdit = new GARRAVEX.DbFun.DrEdit();
        // Runs the two DrEdit catalog operations on CID, DrDelCatalog first and then DrEatCatalog.
        DrEdit.DrDelCatalog(CID);
        DrEdit.DrEatCatalog(CID);

        Chat.ChatNew.RoomOperate RoomInfoOperate = new Chat.ChatNew.RoomOperate();
        Chat.ChatNew.MRoomInfo RoomInfoModel = new Chat.ChatNew.MRoomInfo();
        RoomInfoModel.MID = MID;
        // Loads the room again and sets its CID to 0 before saving, which removes the room's link
        // to the catalog.
        RoomInfoOperate.GetRoomInfo(RoomInfoModel);
        RoomInfoModel.CID = 0;
        RoomInfoOperate.RoomUpdate(RoomInfoModel);
    }

}
