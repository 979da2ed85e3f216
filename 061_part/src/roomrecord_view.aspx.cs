/*
 * Loads a chat room's message records for display in pages of 25, choosing the loader by the
 * "view" query value: admin views call DT_Record2, which passes member, keyword and date filters,
 * and other views call DT_Record, which can narrow the records to two members. On the first
 * request the row count goes to the paging control and a hidden field, and the table is stored in
 * session. Later postbacks read the count back from that field and skip the query. RecordDel is
 * callable through Ajax and deletes a record only when the room's MUID equals ClsPub.curUID.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Chat.ChatNew;

public class ChatNew_roomrecord_view : System.Web.UI.Page
{
    protected HtmlInputText text_m1;
    protected HtmlInputText text_m2;
    protected HtmlInputText text_keyword;
    protected HtmlInputText text_sdate;
    protected HtmlInputText text_edate;
    protected HtmlGenericControl record;
    protected PropertyTest_PagesControl PagesControl1;
    protected HtmlInputHidden hid_RecordCount;
    protected HtmlForm form1;

    /// <summary>
    /// Holds the page number last chosen through the paging control; MygotoPage sets it and it
    /// starts at 0.
    /// </summary>
    public int pageindex = 0;
    protected void Page_Load(object sender, EventArgs e)
    {
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_roomrecord_view));
        int mid = Convert.ToInt32(Request.QueryString["r"]);
        string view = Convert.ToString(Request.QueryString["view"]);
        DataTable DT_record = new DataTable();
        PagesControl1.PageIndex = 0;
        PagesControl1.PageSize = 25;
        if (view == "admin" || view == "admin_sys")
        {
            // An empty hidden field marks the first request; on postback it carries the earlier
            // row count, so the records are not queried again.
            if (hid_RecordCount.Value == string.Empty)
            {
                DT_record = DT_Record2(mid);
                // The delegate is set again on every request in each branch because each request
                // builds a new control instance.
                PagesControl1.GotoPage = new PropertyTest_PagesControl.Invoke_GotoPage(MygotoPage);
                PagesControl1.RowCount = DT_record.Rows.Count;
                hid_RecordCount.Value = Convert.ToString(DT_record.Rows.Count);

                string key = "dtRecord_admin_" + mid;
                // The "admin_" and "general_" prefixes keep the two views of the same room from
                // overwriting each other's cached table.
                Session[key] = DT_record;
            }
            else
            {
                PagesControl1.GotoPage = new PropertyTest_PagesControl.Invoke_GotoPage(MygotoPage);
                PagesControl1.RowCount = Convert.ToInt32(hid_RecordCount.Value);
            }
        }
        else
        {
            if (hid_RecordCount.Value == string.Empty)
            {
                DT_record = DT_Record(mid);
                PagesControl1.GotoPage = new PropertyTest_PagesControl.Invoke_GotoPage(MygotoPage);
                PagesControl1.RowCount = DT_record.Rows.Count;
                hid_RecordCount.Value = Convert.ToString(DT_record.Rows.Count);

                string key = "dtRecord_general_" + mid;
                Session[key] = DT_record;
            }
            else
            {
                PagesControl1.GotoPage = new PropertyTest_PagesControl.Invoke_GotoPage(MygotoPage);
                PagesControl1.RowCount = Convert.ToInt32(hid_RecordCount.Value);
            }
        }
    }


    private void MygotoPage(int pageid)
    {
        pageindex = pageid;
    }

    /// <summary>
    /// ReadWrite session access is requested so the call runs with the session available.
    /// </summary>
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void RecordDel(int crid)
    {
        ZaltaTro.ClTo_M.Cls_MRecordInfo record = new ZaltaTro.ClTo_M.Cls_MRecordInfo();
        record.CRID = crid;
        record.Action = "GET";
        System.Data.SqlClient.SqlConnection dbcon = ChatUtility.GetDbcon();
        // The "GET" action looks up the record by CRID, giving the room MID that the ownership
        // check needs.
        DataTable dt = record.MRecordInfo(ref dbcon);
        dbcon.Close();
        // An unknown CRID ends the call silently, without reporting an error.
        if (dt == null || dt.Rows.Count == 0) return;
        MRoomInfo room = new MRoomInfo();
        room.MID = Convert.ToInt32(dt.Rows[0]["MID"]);
        new RoomOperate().GetRoomInfo(room);
        // Any caller other than the room's MUID returns here and nothing is deleted.
        if (room.MUID != ClsPub.curUID) return;
        MRecordInfo vo = new MRecordInfo();
        vo.CRID = crid;
        RoomRecordOperate DAO = new RoomRecordOperate();
        DAO.RecordDel(vo);
    }


    protected DataTable DT_Record(int mid)
    {
        MRecordInfo info = new MRecordInfo();
        info.MID = mid;

        string type = Convert.ToString(Request.QueryString["type"]);
        // Only the "person" type reads m1 and m2; any other type queries with just the room MID
        // set.
        if (type == "person")
        {
            string m1 = Request.QueryString["m1"];
            string m2 = Request.QueryString["m2"];

            // A "ws-" prefix is removed by taking the second piece of the split, so "ws-15"
            // becomes "15" before the integer conversion.
            if (m1.StartsWith("ws-"))
            {
                string[] m1_Arr = m1.Split('-');
                m1 = m1_Arr[1];
            }
            if (m2.StartsWith("ws-"))
            {
                string[] m2_Arr = m2.Split('-');
                m2 = m2_Arr[1];
            }

            info.Member1 = Convert.ToInt32(m1);
            info.Member2 = Convert.ToInt32(m2);
        }

        RoomRecordOperate DAO = new RoomRecordOperate();
        return DAO.DTRecord(info, type);
    }


    protected DataTable DT_Record2(int mid)
    {
        MRecordInfo info = new MRecordInfo();
        info.MID = mid;

        string type = Convert.ToString(Request.QueryString["type"]);

        // Member names and the keyword are URL-decoded, while the dates are passed on as raw
        // strings for the data layer to interpret.
        string m1 = HttpUtility.UrlDecode(Convert.ToString(Request.QueryString["m1"]));
        string m2 = HttpUtility.UrlDecode(Convert.ToString(Request.QueryString["m2"]));
        string keyword = HttpUtility.UrlDecode(Convert.ToString(Request.QueryString["keyword"]));
        string sdate = Convert.ToString(Request.QueryString["sdate"]);
        string edate = Convert.ToString(Request.QueryString["edate"]);

        RoomRecordOperate DAO = new RoomRecordOperate();
        return DAO.DTRecord2(info, type, m1, m2, keyword, sdate, edate);
    }
}
