/*
 * Shows a chat room's archive state and, on confirm, files the room's meeting record into a
 * catalog folder. Page_Load loads the room by the "r" query value, reads its CID, and uses isGD,
 * CatalogInfo and GDInfo_filepath to show either date fields for a first archive or the current
 * archive's subject, PID and path. but_confirmgd_Click validates the posted dates, target PID and
 * radio choice. It then calls NewGD to create a new archive file or MoveGD to reuse the existing
 * one. Each helper opens its own connection through UserConn and closes it after a single catalog
 * call.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.SessionState;
using System.Data;

using System.Resources;

using System.Xml.Xsl;
using System.Text;
using System.Web.Profile;


using System.Data.SqlClient;

using Chat.ChatNew;
using GARRAVEX.UserConn;
using GARRAVEX.Catalog;
using GARRAVEX.DbFun;

public partial class ChatNew_room_gd : System.Web.UI.Page, IRequiresSessionState
{
    protected HtmlGenericControl b_MName;
    protected HtmlGenericControl span_subject;
    protected HtmlInputText text_lastpath;
    protected HtmlInputRadioButton radiobut_1;
    protected HtmlInputRadioButton radiobut_2;
    /// <summary>
    /// Its child controls are cleared on every request, postbacks included, whenever the room has
    /// no CID or its catalog entry is not archived, so the re-archive choices only render for
    /// archived rooms.
    /// </summary>
    protected HtmlGenericControl div_gdagin;
    protected HtmlInputText Txet_StartDate;
    protected HtmlInputText Txet_EndDate;
    protected HtmlInputText text_newpath;
    protected HtmlInputHidden Text_PID;
    protected HtmlInputHidden Text_CID;
    protected HtmlInputButton but_browseMisTree;
    protected Button but_confirmgd;
    protected HtmlGenericControl div_gd_first;
    protected HtmlGenericControl div_gd_left;
    protected HtmlForm form1;

    /// <summary>
    /// Typed views of the current context's profile and application objects, cast to the generated
    /// types.
    /// </summary>
    protected DefaultProfile Profile
    {
        get { return (DefaultProfile)this.Context.Profile; }
    }
    protected ASP.global_asax ApplicationInstance
    {
        get { return (ASP.global_asax)this.Context.ApplicationInstance; }
    }
    protected void Page_Load(object sender, EventArgs e)
    {
        // Convert.ToInt32 returns 0 when the "r" value is missing, so GetRoomInfo is then asked
        // for room 0.
        int mid = Convert.ToInt32(Request.QueryString["r"]);
        MRoomInfo dbroom = new MRoomInfo();
        RoomOperate ro = new RoomOperate();
        dbroom.MID = mid;
        ro.GetRoomInfo(dbroom);
        b_MName.InnerText = dbroom.MName;
        Text_CID.Value = Convert.ToString( dbroom.CID);

        if (dbroom.CID == 0)
        {
            div_gdagin.Controls.Clear();
        }
        else
        {
            long CID = Convert.ToInt64(dbroom.CID); //该文件
            bool isgd = isGD(CID);
            if (!isgd)
            {
                div_gdagin.Controls.Clear();
            }
        }

        // 页面第一次加载
        if (!this.Page.IsPostBack)
        {
            // Initial values are filled only on the first load, so on a postback the user's edits
            // to dates and path are kept.
            if (dbroom.CID == 0)
            {
                div_gdagin.Controls.Clear();
                Txet_StartDate.Value = Convert.ToDateTime(dbroom.StartDate).ToString("yyyy-MM-dd");
                Txet_EndDate.Value = Convert.ToDateTime(dbroom.EndDate).ToString("yyyy-MM-dd");               
            }
            else
            {
                long CID = Convert.ToInt64(dbroom.CID); //该文件
                bool isgd = isGD(CID);
                if (isgd)
                {
                    CatalogInfo(CID);
                    text_lastpath.Value = GDInfo_filepath(CID);
                    // The new-path box starts as a copy of the current archive path until the user
                    // browses to another folder.
                    text_newpath.Value = text_lastpath.Value;
                }
                else
                {
                    div_gdagin.Controls.Clear();
                    Txet_StartDate.Value = Convert.ToDateTime(dbroom.StartDate).ToString("yyyy-MM-dd");
                    Txet_EndDate.Value = Convert.ToDateTime(dbroom.EndDate).ToString("yyyy-MM-dd"); 
                }
            }
        }
    }

    //判断该文件是不是归档文件
    public bool isGD(long CID)
    {
        // Reads the first row of the catalog entry and counts Mode 50 or 51 as archived; it relies
        // on GetCatalog returning at least one row for CID.
        CatalogBase dr = new CatalogBase();
        DataTable dt = new DataTable();
        dt = dr.GetCatalog(CID);
        bool isgd = false;
        int mode = Convert.ToInt32(dt.Rows[0]["Mode"]);
        if (mode == 50 || mode == 51)
            isgd = true;
        return isgd;
    }

    //文件信息
    public void CatalogInfo(long CID)
    {
        CatalogBase dr = new CatalogBase();
        DataTable dt = new DataTable();
        dt = dr.GetCatalog(CID);

        // The PID written here is posted back as Text_PID and becomes the default target folder in
        // but_confirmgd_Click.
        span_subject.InnerText = Convert.ToString(dt.Rows[0]["Subject"]); 
        Text_PID.Value = Convert.ToString(dt.Rows[0]["PID"]); 
    }

    //归档文件的当前路径
    public string GDInfo_filepath(long CID)
    {
        // Hands CID and an open connection to Cls_GetAllPath and returns its full path string,
        // closing the connection afterwards.
        UserConn o_uc = new UserConn();
        SqlConnection conn = new SqlConnection();
        conn = o_uc.GetSqlDBconn();

        ZaltaTro.ClTo_G.Cls_GetAllPath o_Cls_GetAllPath = new ZaltaTro.ClTo_G.Cls_GetAllPath();
        o_Cls_GetAllPath.CID = CID;
        string AllPath = o_Cls_GetAllPath.GetAllPath(conn);
        conn.Close();
        return AllPath;
    }

    //当目标不是归档文件时,先新建文件,再添加otherfield,建立1个extfile字段.
    public long NewFile(long CID,MRoomInfo dbroom,string recordStartDate,string recordEndDate)
    {
        // Creates the archive file under folder CID with a subject of the form MName(start至end).
        // The ID returned by Add_Catalog becomes the file's CID in NewGD.
        GARRAVEX.Catalog.AddFile addFile = new AddFile();
        addFile.Cat_Subject = dbroom.MName + "(" + recordStartDate + "至" + recordEndDate + ")";
        addFile.Cat_Suffix = ".htm";
        addFile.Cat_ToFolderID = CID;
        addFile.Catalog.Author = ClsPub.curCName;
        addFile.Catalog.FileDate = DateTime.Now.ToString("yyyy-MM-dd");
        addFile.Catalog.MjID = 8;
        addFile.Catalog.Emergency = "普通";
        addFile.Catalog.Tag = "";
        addFile.Catalog.Description = "【" + dbroom.MName + "】会议文件";
        return addFile.Add_Catalog();
    }

    //新建otherfield
    public void addOF(long CID,MRoomInfo dbroom)
    {
        // Convert.ToInt32 throws OverflowException when CID exceeds int range. A room whose
        // Description equals the fixed value compared below gets only the name and description
        // fields; any other room also gets start, end and notice fields.
        int CID_i = Convert.ToInt32(CID);
        string MName = dbroom.MName;
        string StartDate = Convert.ToDateTime(dbroom.StartDate).ToShortDateString();
        string EndDate = Convert.ToDateTime(dbroom.EndDate).ToShortDateString();
        string Description = dbroom.Description;
        string News = ChatUtility.GetContent(dbroom.MNews);

        Otherfield(CID_i, "会议名称", MName);
        Otherfield(CID_i, "描述", Description);
        if (Description != "3Hmis系统会议")
        {
            Otherfield(CID_i, "开始时间", StartDate);
            Otherfield(CID_i, "结束时间", EndDate);
            Otherfield(CID_i, "通告", News);
        }
    }

    //新建otherfield格式化 
    public void Otherfield(long ID, string Name, string Value)
    {
        // Writes one named field on the catalog entry through a fresh connection, using OfType "1"
        // and SubItems "0" together with the UserConn credentials.
        ZaltaTro.ClTo_U.Cls_UpdateOtherField o_Cls_UpdateOtherField = new ZaltaTro.ClTo_U.Cls_UpdateOtherField();
        UserConn o_uc = new UserConn();
        SqlConnection conn = o_uc.GetSqlDBconn();

        o_Cls_UpdateOtherField.CID = ID;
        o_Cls_UpdateOtherField.OperationUid = o_uc.UserUID;
        o_Cls_UpdateOtherField.Password = o_uc.UserPsw;
        o_Cls_UpdateOtherField.Name = Name;
        o_Cls_UpdateOtherField.OfType = "1";
        o_Cls_UpdateOtherField.SubItems = "0"; //子目录
        o_Cls_UpdateOtherField.Value = Value;
        o_Cls_UpdateOtherField.UpdateOtherField(ref conn);
        conn.Close();
    }

    //删除该CID下的所有OF信息
    public void ClearOtherField(long CID)
    {
        // Removes every extra field of CID, so MoveGD can write a fresh set with addOF without
        // mixing in older values.
        UserConn o_uc = new UserConn();
        SqlConnection conn = new SqlConnection();
        conn = o_uc.GetSqlDBconn();
        ZaltaTro.ClTo_C.Cls_ClearOtherField o_Cls_ClearOtherField = new ZaltaTro.ClTo_C.Cls_ClearOtherField();
        o_Cls_ClearOtherField.CID = CID;
        o_Cls_ClearOtherField.OperationUid = o_uc.UserUID;
        o_Cls_ClearOtherField.Password = o_uc.UserPsw;
        o_Cls_ClearOtherField.ClearOtherField(ref conn);
        conn.Close();
    }

    //新建1个ext文件(会议记录)
    public long addExt(long CID,int MID,string recordStartDate, string recordEndDate)
    {
        // Builds the record HTML for the chosen date range and encodes it as GB2312. Size is
        // therefore the byte count, not the character count. An ext record is created first, then
        // the bytes are stored through NewFile_Html keyed by CID, and the ID from the first row of
        // the ext result is returned.
        string RecordH = RecordHTML(MID,recordStartDate, recordEndDate);
        byte[] buf = System.Text.Encoding.GetEncoding("gb2312").GetBytes(RecordH);
        UserConn o_uc = new UserConn();

        ZaltaTro.ClTo_A.Cls_AddFile_Ext o_Cls_AddFile_Ext = new ZaltaTro.ClTo_A.Cls_AddFile_Ext();
        o_Cls_AddFile_Ext.OperationUid = o_uc.UserUID;
        o_Cls_AddFile_Ext.Password = o_uc.UserPsw;
        o_Cls_AddFile_Ext.CID = CID;
        o_Cls_AddFile_Ext.Subject = "会议记录";
        o_Cls_AddFile_Ext.FileDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
        o_Cls_AddFile_Ext.Size = buf.Length;
        o_Cls_AddFile_Ext.Suffix = ".htm";
        SqlConnection conn = new SqlConnection();
        conn = o_uc.GetSqlDBconn();
        DataTable dt = o_Cls_AddFile_Ext.AddFile_Ext(ref conn);
        conn.Close();

        NewFile_Html(CID, buf);
        return Convert.ToInt32(dt.Rows[0]["ID"]);
    }

    //把HTML文件上传到数据库
    public long NewFile_Html(long nID, byte[] Buf)
    {
        UserConn o_uc = new UserConn();
        SqlConnection conn = new SqlConnection();
        conn = o_uc.GetSqlDBconn();
        // rsToBin stores Buf against nID in Files_Ext with suffix .htm; the connection is closed
        // here once that call returns.
        ZaltaTro.ClToMod.rsToBin(ref Buf, nID, o_uc.UserUID, ".htm", "Files_Ext", conn, "", 1);
        conn.Close();
        conn = null;
        return nID;
    }

    //会议纪要
    public string RecordHTML(int MID,string recordStartDate, string recordEndDate)
    {
        // Record HTML comes from RoomRecordOperate.AllRecordHTML for this MID, limited to the
        // given start and end strings.
        MRecordInfo dbrr = new MRecordInfo();
        RoomRecordOperate rro = new RoomRecordOperate();
        dbrr.MID = MID;
        return rro.AllRecordHTML(dbrr, recordStartDate, recordEndDate);
    }

    //清空归档cid下的所有信息
    public void ClearGdls(long CID,int MID)
    {
        // 删除
        DrEdit dr = new DrEdit();
        // Deletes and then empties the old archive catalog, then sets the room's CID to 0 so later
        // loads treat the room as unarchived.
        dr.DrDelCatalog(CID);
        // 清空
        dr.DrEatCatalog(CID);

        // 数据库记录(MROOM表)
        RoomOperate ro = new RoomOperate();
        MRoomInfo dbroom = new MRoomInfo();
        dbroom.MID = MID;
        ro.GetRoomInfo(dbroom);
        dbroom.CID = 0;
        ro.RoomUpdate(dbroom);
    }

    //移动文件(CID到PID)
    public void MoveDrCatalog(long cid,long pid)
    {
        // The move is done by server and database name from UserConn rather than through an open
        // connection.
        UserConn dbuc = new UserConn();
        string SvName = dbuc.SerSVName;
        string DbName = dbuc.SerDBName;
        DrEdit dr = new DrEdit();
        dr.MoveDrCatalog(SvName, DbName, cid, pid);
    }

    //替换标题
    public void ReFileValue_subject(long cid, string MName, string recordStartDate, string recordEndDate)
    {
        UserConn dbuc = new UserConn();
        SqlConnection conn = new SqlConnection();
        conn = dbuc.GetSqlDBconn();
        ZaltaTro.ClTo_R.Cls_ReFieldValue Rv = new ZaltaTro.ClTo_R.Cls_ReFieldValue();
        // Credentials come from ClsPub here, unlike the other helpers, which use UserConn.
        Rv.OperationUid = ClsPub.curUID;
        Rv.Password = ClsPub.Password;
        Rv.ID = cid;
        Rv.FieldName = "Subject";
        Rv.FieldValue = MName + "(" + recordStartDate + "至" + recordEndDate + ")";
        Rv.ReFieldValue(ref conn);
        conn.Close();
    }

    /// <summary>
    /// The order matters: the file must exist before fields and the ext record can attach to its
    /// ID, and the room row is updated last to point at it. The starting value pid is overwritten
    /// by NewFile.
    /// </summary>
    public long NewGD(long pid,MRoomInfo dbroom, string recordStartDate, string recordEndDate)
    {
        long newCID = pid;

        newCID = NewFile(pid,dbroom,recordStartDate,recordEndDate); //先新建 文档
        addOF(newCID,dbroom); //新建otherfield
        addExt(newCID,dbroom.MID, recordStartDate, recordEndDate); // 新建1个1个会议记录 的htm文件
        // Convert.ToInt32 throws if the new ID exceeds int range, and in that case the room row is
        // not updated.
        dbroom.CID = Convert.ToInt32( newCID); //修改Mroom表
        RoomOperate ro = new RoomOperate();
        ro.RoomUpdate(dbroom);
        return newCID;
    }

    /// <summary>
    /// Reuses the room's current archive file. It renames the subject, replaces the extra fields,
    /// adds another record file and moves the file under pid. The room row is not touched because
    /// its CID stays the same.
    /// </summary>
    public long MoveGD(long pid,MRoomInfo dbroom, string recordStartDate, string recordEndDate)
    {

        long oldCID = Convert.ToInt64( dbroom.CID);
        ReFileValue_subject(oldCID,dbroom.MName, recordStartDate, recordEndDate);
        ClearOtherField(oldCID); //清空附字段
        addOF(oldCID,dbroom); //新建otherfield
        addExt(oldCID,dbroom.MID, recordStartDate, recordEndDate); // 新建1个1个会议记录 的htm文件
        MoveDrCatalog(oldCID,pid); //移动文件
        return oldCID;
    }

    protected void but_confirmgd_Click(object sender, EventArgs e)
    {
        //验证归档
        if (Request["text_lastpath"] != null && Convert.ToInt16(Request.Form["radiobutton1"]) == 0)// 当该会议已归档时,归档选项数值为0!
        {
            ClientScript.RegisterStartupScript(this.GetType(), "", "<script>alert('未选择归档操作！');</script>");
            return;
        };
        if (Request["Txet_StartDate"] == string.Empty || Request["Txet_EndDate"] == string.Empty)
        {
            ClientScript.RegisterStartupScript(this.GetType(), "", "<script>alert('未填写起止日期！');</script>");
            // After each failed check, the posted radio choice is restored so the user does not
            // lose it on the re-rendered page.
            setRadiobutton1Value();
            return;
        };
        if (Request["Text_PID"] == string.Empty)
        {
            ClientScript.RegisterStartupScript(this.GetType(), "", "<script>alert('未选择归档目录！');</script>");
            setRadiobutton1Value();
            return;
        };
        string recordStartDate = Request["Txet_StartDate"];
        string recordEndDate = Request["Txet_EndDate"];

        // DateTime.Parse throws on text that is not a date. Equal start and end dates pass this
        // check.
        if (DateTime.Parse(recordStartDate) > DateTime.Parse(recordEndDate))
        {
            ClientScript.RegisterStartupScript(this.GetType(), "", "<script>alert('起止时间填写不当！');</script>");
            setRadiobutton1Value();
            return;
        };

        // The room is reloaded from the database so that CID reflects the stored archive, not page
        // state.
        MRoomInfo dbroom = new MRoomInfo();
        int mid = Convert.ToInt32(Request.QueryString["r"]);
        dbroom.MID = mid;
        RoomOperate ro = new RoomOperate(); //查数据库,获得会议信息
        ro.GetRoomInfo(dbroom);

        long currentCID = Convert.ToInt64(dbroom.CID);
        long CurrentPID = Convert.ToInt64(Request["Text_PID"]); //指定归档的位置PID
        long newCID = 0;

        // With no last path, a room with CID 0 gets a new archive file, while an existing CID is
        // reused by MoveGD. With a last path, radio 1 clears the old archive before creating a new
        // one and radio 2 keeps it; any other value leaves newCID at 0.
        if (Request["text_lastpath"] == null) //第1次归档
        {
            if (currentCID == 0) //1.1首次归档,原来的归档文件夹不存在
            { 
                // 新建1个归档文件
                newCID = NewGD(CurrentPID, dbroom, recordStartDate, recordEndDate);
            }
            else //1.2删除之前归档并保存至其他位置
            {
                newCID = MoveGD(CurrentPID, dbroom, recordStartDate, recordEndDate);
            }
        }
        else //转移归档//radiobutton1  1删除之前归档 2保留之前归档
        {
            short radioval = Convert.ToInt16(Request["radiobutton1"]);
            switch (radioval)
            {
                case 1: //2.1删除,并保存至新位置
                    ClearGdls(currentCID, mid); // 清空归档附下的所有内容!和第1次不同之处
                    // 新建1个归档文件
                    newCID = NewGD(CurrentPID, dbroom, recordStartDate, recordEndDate);
                    break;
                case 2: //2.2保留,并保存至新位置 和第1次一样
                    newCID = NewGD(CurrentPID, dbroom, recordStartDate, recordEndDate);
                    break;
            }
        }

        // 执行完后,弹出提示窗,并跳转到归档成功后的目录
        this.Page.RegisterStartupScript("key", "<script>alert('归档成功！');exitGD();window.open('../PropertyTest/mireMexCards.aspx?IsTl=3&ItemID=" + newCID + "');</script>");
    }

    /// <summary>
    /// Rechecks the radio matching the posted value; values other than 1 or 2 leave both buttons as
    /// rendered.
    /// </summary>
    protected void setRadiobutton1Value(){
        switch(Convert.ToInt16(Request.Form["radiobutton1"])){
            case 1:
                this.radiobut_1.Checked = true;
                break;
            case 2:
                this.radiobut_2.Checked = true;
                break;
            default:
                break;
        }
    }
}
