/*
 * Shows and edits a meeting room record chosen by the query value "r", and keeps the room's link
 * to a catalog file in step. Page_Load passes the id to ShowLoad. ShowLoad fills read-only spans
 * through RoomOperate and checks the linked file through getFileInfo. If the file is gone it
 * clears the link in the database; otherwise GetRight decides which file buttons stay usable.
 * Saving goes through the postback handlers EditorInfo_Click and AddInfo_Click, which read raw
 * form fields, or through the Ajax methods Add and Update. Update and EditorInfo_Click change
 * nothing unless the stored owner matches the current user.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Profile;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using Chat.ChatNew;
using GARRAVEX.UserConn;
using GARRAVEX;
using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_G;
using GARRAVEX.Catalog;

public partial class ChatNew_roominfo_view : System.Web.UI.Page
{
    /// <summary>
    /// Each span_ control shows a stored value read-only, while the matching Text_ inputs carry the
    /// edited value back on postback.
    /// </summary>
    protected HtmlGenericControl span_MName;
    protected HtmlInputText Text_MName;

    protected HtmlGenericControl span_StartTime;
    protected HtmlInputText Text_StartDate;
    protected HtmlInputText Text_StartTime;

    protected HtmlGenericControl span_EndTime;
    protected HtmlInputText Text_EndDate;
    protected HtmlInputText Text_EndTime;

    protected HtmlGenericControl span_IsEnable;
    protected HtmlGenericControl span_IsSecrets;
    protected HtmlGenericControl span_AllowAnyOne;

    protected HtmlTable TAB_Rinfo_main;

    protected HtmlGenericControl span_filepath;
    protected HtmlInputText Text_filepath;
    /// <summary>
    /// Text_CID and Text_CID_last both start from the same stored file id (or "0"); the form posts
    /// Text_CID back as the room's new file link.
    /// </summary>
    protected HtmlInputHidden Text_CID;
    protected HtmlInputHidden Text_CID_last;
    /// <summary>
    /// Receives the third field of the file info string, the PID column of the catalog row, and is
    /// only set when the link is valid.
    /// </summary>
    protected HtmlInputHidden Text_PID;
    protected HtmlInputButton but_openMisTree;
    protected HtmlInputButton but_property;
    protected HtmlTableCell newpath_tip;
    protected HtmlTableRow tr_filepath_desc;

    protected HtmlGenericControl span_desc;
    protected HtmlInputText Text_desc;
    protected System.Web.UI.WebControls.Button EditorInfo;
    protected System.Web.UI.WebControls.Button AddInfo;
    protected HtmlTableRow TR_input_update;

    protected HtmlGenericControl Mfilepath;
    protected HtmlGenericControl b_subject;
    protected HtmlGenericControl dt_Tag;

    protected HtmlInputButton but_next;
    protected HtmlForm form1;

    /// <summary>
    /// Gives typed access to the request's profile and application objects by casting the base
    /// instances.
    /// </summary>
    protected new DefaultProfile Profile
    {
        get
        {
            return ((DefaultProfile)(this.Context.Profile));
        }
    }
    protected new ASP.global_asax ApplicationInstance
    {
        get
        {
            return ((ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_roominfo_view));
        // A missing "r" converts to 0 rather than throwing, so only an explicit -1 skips loading.
        int roomid = Convert.ToInt32(Request.QueryString["r"]);

        if (roomid != -1)
        {
            ShowLoad(roomid);
        }
    }

/// <summary>
/// 展现信息。从数据库中读取出相应roomid的信息内容
/// </summary>
    protected void ShowLoad(int mid)
    {
        // GetRoomInfo fills the passed object in place, so MID must be set before the call.
        MRoomInfo minfo = new MRoomInfo();
        RoomOperate mope = new RoomOperate();
        minfo.MID = mid;
        mope.GetRoomInfo(minfo);

        // Rooms with this fixed description have the whole info table hidden.
        if (minfo.Description == "3Hmis系统会议")
        {
            TAB_Rinfo_main.Style.Add("display","none");
        }

        // A CID of 0 means no file is linked, so the file area shows the not-set text and the
        // property button is hidden.
        if (minfo.CID == 0) //如果会议未创建附件
        {
            this.span_MName.InnerText = minfo.MName;
            this.span_StartTime.InnerText = Convert.ToDateTime(minfo.StartDate).ToString("yyyy-MM-dd HH:mm");
            this.span_EndTime.InnerText = Convert.ToDateTime(minfo.EndDate).ToString("yyyy-MM-dd HH:mm");
            this.span_IsEnable.InnerText = ChangeShort(minfo.IsEnable);
            this.span_IsSecrets.InnerText = ChangeShort(minfo.IsSecrets);
            this.span_AllowAnyOne.InnerText = ChangeShort(minfo.AllowAnyOne);
            this.span_filepath.InnerHtml = "(未设置)";
            this.Text_CID.Value = "0";
            this.Text_CID_last.Value = "0"; 
            this.but_property.Style.Add("display","none");

            if (minfo.Description != string.Empty)
            {
                this.span_desc.InnerText = minfo.Description;
            }
            else
            {
                this.span_desc.InnerText = "(未添加)";
            }
        }
        else //如果该会议已经创建附件
        {
            this.span_MName.InnerText = minfo.MName;                                                        //会议名称显示
            this.span_StartTime.InnerText = Convert.ToDateTime(minfo.StartDate).ToString("yyyy-MM-dd HH:mm");  //会议开始时间显示
            this.span_EndTime.InnerText = Convert.ToDateTime(minfo.EndDate).ToString("yyyy-MM-dd HH:mm");      //会议结束时间显示
            this.span_IsEnable.InnerText = ChangeShort(minfo.IsEnable);                                       //是否开启显示
            this.span_IsSecrets.InnerText = ChangeShort(minfo.IsSecrets);                                   //是否加密显示
            this.span_AllowAnyOne.InnerText = ChangeShort(minfo.AllowAnyOne);                               //会议通知显示
            string str = getFileInfo(Convert.ToInt64(minfo.CID));  //文件信息
            if (str == string.Empty)//未设置
            {
                this.span_filepath.InnerHtml = "(未设置)";                                                   //文件信息显示
                this.Text_CID.Value = "0";
                this.Text_CID_last.Value = "0"; 
                // Writing CID 0 back removes a link to a missing file, so later loads take the
                // no-file branch directly.
                minfo.CID = 0;
                mope.RoomUpdate(minfo);
                but_property.Style.Add("display", "none");
            }
            else//已经设置
            {
                // Field order follows getFileInfo: 0 Subject, 1 Suffix, 2 PID, 3 RecycleID, 4 Tag.
                string[] str1 = str.Split('\u0001');
                // When PID and RecycleID differ, the file counts as removed and the link is
                // cleared just as in the empty case above.
                if (Convert.ToInt64(str1[2]) != Convert.ToInt64(str1[3]))//该文档已经被删除
                {
                    this.span_filepath.InnerHtml = "(未设置)";            //文件信息显示
                    this.Text_CID.Value = "0";
                    this.Text_CID_last.Value = "0"; 
                    minfo.CID = 0;
                    mope.RoomUpdate(minfo);
                    but_property.Style.Add("display", "none");
                }
                else //该文档没有被删除
                {
                    // The shown path is the folder path followed by subject and suffix joined
                    // directly, so any dot must already be part of the stored suffix.
                    this.span_filepath.InnerText = getAllPath(Convert.ToInt64(minfo.CID)) + str1[0] + str1[1]; //文件信息显示
                    this.Text_CID.Value = Convert.ToString(minfo.CID);
                    this.Text_CID_last.Value = Convert.ToString(minfo.CID); 
                    this.Text_PID.Value = str1[2];

                    this.but_openMisTree.Attributes.Add("onclick", "openTip()");
                    this.Mfilepath.InnerText = getAllPath(Convert.ToInt64(minfo.CID));
                    this.b_subject.InnerText = str1[0];
                    this.dt_Tag.InnerText = str1[4];

                    string[] result;
                    //绑定按钮之前先检查设么当前人员的权限
                    result = GetRight(minfo.CID);
                  
                    //如果该人员没有权限删除(or移动文件),那么该按钮Disable
                    if (result[1] == "False")
                    {
                        this.but_openMisTree.Disabled = true;
                        this.but_openMisTree.Attributes.Add("title", "你没有该文件的删除权限");
                        this.but_openMisTree.Style.Add("cursor", "default");
                    }

                    //如果该人员没有权限查看文件,那么该按钮Disable
                    if (result[2] == "False")
                    {
                        this.but_property.Disabled = true;
                        this.but_property.Attributes.Add("title", "你没有该文件的阅读权限");
                        this.but_property.Style.Add("cursor", "default");
                    }
                }
            }

            if (minfo.Description != string.Empty)
            {
                this.span_desc.InnerText = minfo.Description;
            }
            else
            {
                this.span_desc.InnerText = "(未添加)";
            }
        }
    }

    /// <summary>
    /// Called from client script; inserts a new room owned by the current session user, taking the
    /// file id as given.
    /// </summary>
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void Add(int CID,string mname,string startdate,string enddate,short isenable,short issecrets,short allowanyone,string desc)
    {
        MRoomInfo minfo = new MRoomInfo();
        RoomOperate mope = new RoomOperate();

        minfo.MUID = ClsPub.curUID;
        minfo.MName = mname;
        minfo.StartDate = startdate;
        minfo.EndDate = enddate;
        minfo.IsEnable = isenable;
        minfo.IsSecrets = issecrets;
        minfo.AllowAnyOne = allowanyone;
        minfo.Description = desc;
        minfo.CID = CID;

        mope.RoomAdd(minfo);
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void Update(int MID,int CID,string mname,string startdate,string enddate,short isenable,short issecrets,short allowanyone,string desc)
    {
        MRoomInfo minfo = new MRoomInfo();
        RoomOperate mope = new RoomOperate();

        // The stored room is loaded first so ownership comes from the database, not from the
        // caller's arguments.
        MRoomInfo owner = new MRoomInfo();
        owner.MID = MID;
        mope.GetRoomInfo(owner);
        if (owner.MUID != ClsPub.curUID)
        {
            // A non-owner's call returns silently, so the client gets no sign that nothing was
            // saved.
            return;
        }

        minfo.MID = MID;
        minfo.CID = CID;
        minfo.MName = mname;
        minfo.StartDate = startdate;
        minfo.EndDate = enddate;
        minfo.IsEnable = isenable;
        minfo.IsSecrets = issecrets;
        minfo.AllowAnyOne = allowanyone;
        minfo.Description = desc;
        // The owner is set again to the current user, which equals the stored owner after the
        // check above.
        minfo.MUID = ClsPub.curUID;

        mope.RoomUpdate(minfo);
    }

    /// <summary>
    /// Turns the stored short flags into yes/no text: 1 gives "是", and every other value, for
    /// example 0 or 2, gives "否".
    /// </summary>
    public string ChangeShort(short value)
    {
        return (value == 1 ? "是" : "否");
    }

    /// <summary>
    /// Opens a connection from UserConn, lets Cls_GetAllPath build the folder path for the catalog
    /// id on it, then closes it.
    /// </summary>
    public string getAllPath(long cid)
    {
        UserConn user = new UserConn();
        SqlConnection sqlconn = new SqlConnection();
        sqlconn = user.GetSqlDBconn();
        Cls_GetAllPath allpath = new Cls_GetAllPath();
        allpath.CID=cid;
        string retstr= allpath.GetAllPath(sqlconn);
        sqlconn.Close();
        return retstr;
    }
    public string getFileInfo(long cid)
    {
        string retstr = string.Empty;
        CatalogBase NewTable = new CatalogBase();
        System.Data.DataTable mCatalog = NewTable.GetCatalog(cid);
        if(mCatalog.Rows.Count>0)
        {
            retstr = Convert.ToString(mCatalog.Rows[0]["Subject"])+"\u0001" + Convert.ToString(mCatalog.Rows[0]["Suffix"])+"\u0001" +
                Convert.ToString(mCatalog.Rows[0]["PID"]+"\u0001"+ Convert.ToString(mCatalog.Rows[0]["RecycleID"])+"\u0001"+Convert.ToString(mCatalog.Rows[0]["Tag"]));
        }
        return retstr;
    }
    //获取该文件的权限方法
    public string[] GetRight(int CID)
    {
        SqlConnection DBconn = new SqlConnection();
        UserConn userconn = new UserConn();
        DBconn = userconn.GetSqlDBconn();
        Cls_GetRight NewItem = new Cls_GetRight();
        NewItem.ID = CID;
        NewItem.OperationUid = userconn.UserUID; //UID (发布/删除/移动) 人
        NewItem.Password = userconn.UserPsw;

        // The flags are read after GetRight, which fills them on the same object.
        int res = NewItem.GetRight(ref DBconn);

        bool res_isdel1 = NewItem.CanDelFile;
        bool res_isdel2 = NewItem.CanReadCatalog;

        DBconn.Close();

        return new string[] { res.ToString(), res_isdel1.ToString(), res_isdel2.ToString() };
    }

    protected void EditorInfo_Click(object sender, EventArgs e)
    {
        string mname = Request["Text_MName"];
        // The date and time inputs are joined with one space into the single string the room
        // record stores.
        string startdate = Request["Text_StartDate"] + " " + Request["Text_StartTime"];
        // A missing Text_CID converts to 0, which saves the room without a file link.
        long cid = Convert.ToInt64(Request["Text_CID"]);

        MRoomInfo mroom = new MRoomInfo();
        RoomOperate ope = new RoomOperate();

        mroom.MID = Convert.ToInt32(Request.QueryString["r"]);
        MRoomInfo owner = new MRoomInfo();
        owner.MID = mroom.MID;
        ope.GetRoomInfo(owner);
        // The same owner check as Update, so a posted form cannot change another user's room.
        if (owner.MUID != ClsPub.curUID)
        {
            return;
        }
        mroom.MUID = ClsPub.curUID;
        mroom.MName = mname;
        mroom.StartDate = startdate;
        mroom.EndDate = Request["Text_EndDate"] + " " + Request["Text_EndTime"];
        // The three radio groups post their values as text; a group with no choice converts to 0.
        mroom.IsEnable = Convert.ToInt16(Request.Form["radiobutton1"]);
        mroom.IsSecrets = Convert.ToInt16(Request.Form["radiobutton2"]);
        mroom.AllowAnyOne = Convert.ToInt16(Request.Form["radiobutton3"]);
        mroom.CID = Convert.ToInt32(cid);
        mroom.Description = Request["Text_desc"];

        ope.RoomUpdate(mroom);

        // After saving, the room list and header frames reload and this frame reopens the view for
        // the same room.
        this.Page.RegisterStartupScript("key", "<script>parent.frames(\"iframe_roomlist\").location.reload();parent.frames(\"iframe_roominfo_head\").location.reload();window.location = \"roominfo_view.aspx?action=show&r=" + mroom.MID + "\";</script>");
    }

    protected void AddInfo_Click(object sender, EventArgs e)
    {
        MRoomInfo minfo = new MRoomInfo();
        RoomOperate mope = new RoomOperate();

        minfo.MUID = ClsPub.curUID;
        // Unlike EditorInfo_Click, no room id or owner lookup is needed, because the new room
        // always belongs to the current user.
        minfo.MName = Request["Text_MName"];
        minfo.StartDate = Request["Text_StartDate"] + " " + Request["Text_StartTime"];
        minfo.EndDate = Request["Text_EndDate"] + " " + Request["Text_EndTime"];
        minfo.IsEnable = Convert.ToInt16(Request.Form["radiobutton1"]);
        minfo.IsSecrets = Convert.ToInt16(Request.Form["radiobutton2"]);
        minfo.AllowAnyOne = Convert.ToInt16(Request.Form["radiobutton3"]);
        minfo.Description = Request["Text_desc"];
        // Text_CID still holds the file id chosen on the page, or "0" when none was set.
        minfo.CID = Convert.ToInt32(Request["Text_CID"]);

        // Once the room is added, the parent page is sent to the admin page so the room tree shows
        // the new room.
        mope.RoomAdd(minfo);

        //刷新会议树iframe页
        this.Page.RegisterStartupScript("key", "<script>parent.location.href=\"RoomAdmin.aspx?type=addgeneral\";</script>");
    }
}
