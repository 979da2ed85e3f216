/*
 * Drafts a meeting notice for a room, saves it as a new HTML catalog file, and mails it to users
 * chosen earlier. Page_Load moves the recipient IDs from session into a hidden field and looks up
 * the room from query value "r". It fills the header cells and hid_rcid with the room's CID, or
 * closes the window when CID is 0. Otherwise it pre-fills the form. Submit reads the hidden fields
 * back, creates the file through NewFile, and registers a mail through submitNotice. It then adds
 * each recipient with the returned batch and records a day-book entry.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using GARRAVEXLibrary;
using GARRAVEX.Catalog;
using GARRAVEX.DbFun;
using GARRAVEX.ProcessMail;
using Chat.ChatNew;


public class ChatNew_roommail : System.Web.UI.Page
{
    protected HtmlGenericControl b_mname;
    protected HtmlTableCell td_starttime;
    protected HtmlTableCell td_endtime;
    protected Label path;
    protected HtmlInputText Subject;
    protected HtmlInputText Author;
    protected HtmlInputText Tag;
    protected HtmlInputText FileDate;
    protected HtmlSelect MjID;
    protected HtmlSelect Emy;
    protected HtmlTextArea Description;
    protected HtmlEdit_EditControl EditControl1;
    protected HtmlInputButton Button1;
    protected HtmlInputHidden hid_mailuids;
    protected HtmlInputHidden hid_rcid;
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        // The IDs travel with the form instead of the session. A missing session value becomes an
        // empty string, which Submit rejects.
        hid_mailuids.Value = Convert.ToString(Session["mailuids"]);
        Session.Remove("mailuids");

        // A missing "r" converts to 0.
        int mid = Convert.ToInt32(Request.QueryString["r"]);
        int CID = RoomInfo(mid);

        if (CID == 0)
        {
            this.Page.RegisterStartupScript("key", "<script>alert('未设置对应文件！');window.close();</script>");
            return;
        }

        LoadFileInfo();
    }


    /// <summary>
    /// Writes the room header and hid_rcid. The returned CID is the only guard Page_Load checks.
    /// </summary>
    private int RoomInfo(int mid)
    {
        MRoomInfo minfo = new MRoomInfo();
        minfo.MID = mid;

        RoomOperate ri = new RoomOperate();
        ri.GetRoomInfo(minfo);

        this.b_mname.InnerText = minfo.MName;
        this.td_starttime.InnerText = Convert.ToDateTime(minfo.StartDate).ToString("yyyy-MM-dd HH:mm");
        this.td_endtime.InnerText = Convert.ToDateTime(minfo.EndDate).ToString("yyyy-MM-dd HH:mm");
        this.hid_rcid.Value = Convert.ToString(minfo.CID);

        return minfo.CID;
    }

    private void LoadFileInfo()
    {
        GARRAVEX_Table GARRAVEX = new GARRAVEX_Table();

        // Reads b_mname, so RoomInfo must have filled it before this runs.
        this.Subject.Value = "【" + this.b_mname.InnerText + "】会议通知";
        this.Author.Value = GARRAVEX.UserCName;
        this.FileDate.Value = System.DateTime.Now.ToShortDateString();

        this.MjID.DataSource = GARRAVEX.T_MiJi_Get();
        this.MjID.DataTextField = "Name";
        this.MjID.DataValueField = "MjID";
        this.MjID.DataBind();
        // Defaults to the last item. With no rows, Count - 1 is -1, which leaves nothing selected.
        this.MjID.SelectedIndex = this.MjID.Items.Count - 1;

        this.Emy.DataSource = GARRAVEX.T_Emy_Get();
        this.Emy.DataTextField = "Emergency";
        this.Emy.DataValueField = "Emergency";
        this.Emy.DataBind();
        this.Emy.SelectedIndex = this.Emy.Items.Count - 1;

        GARRAVEX_Public lib = new GARRAVEX_Public();
        // hid_rcid is set by RoomInfo. The path shown is the parent folder of the room's file,
        // where NewFile will place the notice.
        long pid = GetPid(Convert.ToInt64(hid_rcid.Value));
        this.path.Text = lib.P_GetPath(pid);

        //提交按钮添加发送时编辑器也被提交
        this.Button1.Attributes.Add("onclick", "AttachSubmit();" + ClientScript.GetPostBackEventReference(Button1, "Click") + ";this.disabled=true; this.value='提交发送中...';");
    }

    /// <summary>
    /// 生成通知文件
    /// </summary>
    public long NewFile(long cid)
    {
        // Values are read from the posted form by field name, not from the server controls.
        AddFile addfile = new AddFile();
        addfile.Cat_Subject = Request["Subject"];
        addfile.Cat_Suffix = ".htm";

        // Places the notice in the same parent folder as the room's file.
        addfile.Cat_ToFolderID = GetPid(cid);

        addfile.Catalog.Author = Request["Author"];
        addfile.Catalog.FileDate = Request["FileDate"];
        addfile.Catalog.MjID = Convert.ToInt16(Request["MjID"]);
        addfile.Catalog.Emergency = Request["Emy"];
        addfile.Catalog.Tag = Request["Tag"];
        addfile.Catalog.Description = Request["Description"];

        // The catalog ID is needed before the body is written, because the editor's HTML with
        // images is generated against that ID.
        long FID = addfile.Add_Catalog();
        addfile.NewFile_Html(FID, EditControl1.GetInnerHTML_hasImg(FID));

        return FID; //通知文件ID
    }

    /// <summary>
    /// 转换新文件的父ID
    /// </summary>
    /// <param name="cid">所选会议文件ID</param>
    /// <returns></returns>
    public long GetPid(long cid)
    {
        CatalogBase catalog = new CatalogBase();
        DataTable dt = catalog.GetCatalog(cid);

        // Only the first row is used. An empty table throws here.
        return Convert.ToInt64(dt.Rows[0]["PID"]);
    }


    /// <summary>
    /// 会议通知的收办
    /// </summary>
    protected void Submit(object sender, EventArgs e)
    {
        // An empty ID list stops before any file or mail is created.
        string UIDS = Request["hid_mailuids"];
        if (UIDS == string.Empty)
        {
            Response.Write("<script>alert('提交失败，请重新操作！');window.close();</script>");
            return;
        }

        long rcid = Convert.ToInt64(Request["hid_rcid"]);

        //会议通知文件生成
        long CID = NewFile(rcid);
        //通知发阅
        string[] newmail = submitNotice(CID);

        // For example, "3,7" gives two mailNotice calls, one with UID 3 and one with UID 7, both
        // sharing batch newmail[1].
        string[] UIDarr = UIDS.Split(',');
        foreach (string id in UIDarr)
        {
            int UID = Convert.ToInt32(id);
            mailNotice(CID, Convert.ToInt16(newmail[1]), UID);
        }

        MailBase MB = new MailBase();

        // Uses elements 0, 1 and 2 of the array that submitNotice returned.
        MB.NewDayBook(CID, Convert.ToInt16(newmail[0]), Convert.ToInt16(newmail[1]), Convert.ToInt32(newmail[2]));

        Response.Write("<script>alert('会议通知发送完毕！');window.close();</script>");
    }

    public void mailNotice(long CID, short Batch, int UID)
    {
        // These fixed classification pairs go into AddMailTo through Av.WiteTo().
        ArrayValue Av = new ArrayValue("Tel");
        Av.Add("Mj", "平件");
        Av.Add("Emy", "普通");

        MailBase mb = new MailBase();
        mb.AddMailTo(CID, Batch, 2, "", 0, 12, "阅读", "", 24, 0, "", UID, "", "", Av.WiteTo(), "浏览、了解与评判");
    }


    public string[] submitNotice(long CID)
    {
        NewMail newm = new NewMail();
        // Submit converts the first three elements of this result to numbers.
        return newm.AddNewMail(CID, 0, (short)24, 0, "平件");
    }
}
