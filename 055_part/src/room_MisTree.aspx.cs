/*
 * Code-behind for a page that shows a catalog tree (MisTreeView1) for picking a folder, plus Ajax
 * endpoints that file a meeting room's data into that catalog. Page_Load registers the class for
 * Ajax and sets up the tree from the "type" query value; the click scripts it injects call back
 * into the Ajax methods. roomgd loads the room by MID, creates a new ".htm" catalog entry under
 * the chosen folder, writes the meeting fields, attaches the rendered meeting record, then saves
 * the new CID on the room. roomgd2 reuses the room's existing CID: it clears and rewrites the
 * fields, attaches the record, and moves the entry under the chosen folder. Most helpers open a
 * connection through UserConn for each call and close it afterwards.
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
using Ajax;
using GARRAVEX.Catalog;
using System.Data.SqlClient;
using ZaltaTro;
using System.Text;
using GARRAVEX.DbFun;
using static ZaltaTro.ClTo_G;

public partial class ChatNew_room_MisTree : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // The tree's click scripts call ChatNew_room_MisTree.xxx(...).value, so the class must be
        // registered before the page is rendered.
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_room_MisTree));
        //注册Ajax方法
        int MID = Convert.ToInt32(Request.QueryString["Mid"]);
        LoadGDTree(MID);

    }

    //判断是否为可用的目录
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public Boolean isGDCatalog(long CID)
    {
        CatalogBase cb = new CatalogBase();
        // Only the first row is read, so a CID with no catalog row throws at Rows[0].
        DataTable dt = cb.GetCatalog(CID);
        Boolean b =true;
        string suffix = Convert.ToString(dt.Rows[0]["Suffix"]);
        int Mode = Convert.ToInt32(dt.Rows[0]["Mode"]);
        // The folder can be archived into only when its suffix is "#Archive" and its Mode is not
        // 51. For example, "#Archive" with Mode 50 gives true, and "#Archive" with Mode 51 gives
        // false.
        if (suffix != "#Archive" || Mode == 51)
        {
            b=false;
        }
        return b;

    }

    /// <summary>
    /// 归档功能
    /// </summary>
    /// <param name="cid">目标路径的ID</param>
    /// <returns>cid,drPath</returns>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public string roomgd(long CID, int MID)
    {
        RoomOperate Roomtest = new RoomOperate();
        MRoomInfo dbroom = new MRoomInfo();
        dbroom.MID = MID;
        // GetRoomInfo fills dbroom from MID. The steps below need its MName, dates, description
        // and news, so it must run first.
        Roomtest.GetRoomInfo(dbroom);

        long NewCID = NewFile(CID, dbroom);
        addOF(NewCID, dbroom);
        addExt(NewCID, MID);
        // The new CID is stored as an int, so an ID above Int32.MaxValue throws OverflowException.
        dbroom.CID = Convert.ToInt32(NewCID);
        Roomtest.RoomUpdate(dbroom);
        // Returns "cid,path"; the client script splits this on the comma and puts r[0] and r[1]
        // into separate fields.
        return Convert.ToString(NewCID) + "," + getAllPath(NewCID);
    }

    /// <summary>
    /// 归档(CID存在的情况下)
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public string roomgd2(long CID, int MID)
    {
        RoomOperate Roomtest = new RoomOperate();
        MRoomInfo dbroom = new MRoomInfo();
        dbroom.MID = MID;
        Roomtest.GetRoomInfo(dbroom);
        // Here the room's own stored CID is the entry being refiled; the CID argument is the
        // destination folder, used only by the move below.
        long NewCID = Convert.ToInt64(dbroom.CID);

        // Old field values are cleared first, so a repeated archive rewrites the fields instead of
        // adding to them.
        ClearOtherField(NewCID);
        addOF(NewCID, dbroom);
        addExt(NewCID, MID);
  
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        string sv = uc.SerSVName;
        string db = uc.SerDBName;
        DrEdit de = new DrEdit();
        // Moves the entry NewCID under the folder CID, the same way MoveDrCatalog(cid, pid) does
        // below.
        de.MoveDrCatalog(sv, db, NewCID, CID);

        return Convert.ToString(NewCID) + "," + getAllPath(NewCID);

    }
    //生成新文件
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
     public string setCID(long CID,string MName,string StartDate)
     {

        // NewFile reads only MName from this object, so the other values set here do not affect
        // the created entry.
        MRoomInfo dbroom = new MRoomInfo();
        dbroom.MName = MName;
        dbroom.StartDate = StartDate;
        dbroom.Description = "";
        long NewCID = NewFile(CID, dbroom);      

        return Convert.ToString(NewCID) + "," + getAllPath(NewCID);
     }
    public void LoadGDTree(int MID)
    {
        GARRAVEX.UserConn.UserConn v = new GARRAVEX.UserConn.UserConn();
        // The tree reads its catalog from the user's current server and database.
        MisTreeView1.InitDB = v.curDB;
        MisTreeView1.InitSV = v.curSV;
        MisTreeView1.OrgNum = 2;
        MisTreeView1.TopId = 0;
        MisTreeView1.ShowHead =0;
        MisTreeView1.JavaScript_oncontextmenu = "";
        string type = Request.QueryString["type"];
        // For any other type, JavaScript is left unset and only the context-menu script is
        // cleared. Inside each script, el is the clicked node and el.id is its CID.
        switch(type)
        {
            case "setcid":
                MisTreeView1._NotShowLi = "mode<50 and suffix<>'#Tpls' and suffix<>'#RecycleBin'";
                // Takes the meeting name and the start date plus time from the parent frame,
                // creates the file, and writes the returned CID and path back into the parent's
                // fields. It then hides the tree and disables its open button.
                MisTreeView1.JavaScript =
            "var mn = parent.$('Text_MName').value;" +
            "var sd = parent.$('Text_StartDate').value + ' ' + parent.$('Text_StartTime').value;" +
            "var file = ChatNew_room_MisTree.setCID(el.id,mn,sd).value;" +
            "var r = file.split(',');" +
            "parent.$('Text_CID').value = r[0];" +
            "parent.$('filepath').value = r[1];" +
            "parent.$('div_MisTree').style.display='none';" +
            "parent.$('but_openMisTree').disabled='disabled';" +
            "parent.$('but_openMisTree').style.cursor='default';";
                break;
            case "roomgd":
                MisTreeView1._NotShowLi = "mode=50 or mode=51";
                // Checks the clicked folder with isGDCatalog before anything is written. If the
                // check fails it stops with an alert; otherwise it stores the folder ID and full
                // path in the parent form for a later roomgd or roomgd2 call.
                MisTreeView1.JavaScript =
            "var isgdcatalog = ChatNew_room_MisTree.isGDCatalog(el.id).value;" +
            "if(isgdcatalog == false)" +
            "{" +
                "alert('该目录不能归档，请重新选择归档目录。');" +
                "return false;" +
            "}" +
            "parent.$('Text_PID').value = el.id;" +
            "parent.$('text_newpath').value = ChatNew_room_MisTree.getAllPath2(el.id).value;" +
            "parent.$('div_MisTree').style.display='none';";
                break;
            case "roomadd":
                MisTreeView1._NotShowLi = "mode<50 and suffix<>'#Tpls' and suffix<>'#RecycleBin'";
                // Passes the clicked node's CID to the roomadd function defined in the page's own
                // script.
                MisTreeView1.JavaScript = "roomadd(el.id)";
                break;
            case "roomeditor":
                MisTreeView1._NotShowLi = "mode<50 and suffix<>'#Tpls' and suffix<>'#RecycleBin'";
                MisTreeView1.JavaScript = "roomeditor(el.id)";
                break;
        }

 
    }
    //归档功能
    ///<summary>
    ///功能 生成新文件
    /// 输入  CID目标路径的ID  MName文件名 
    /// 输出   文件的ID（long型）
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public long NewFile2(long CID, string MName)
    {
        // Same as NewFile, except that the name comes in directly and the author comes from
        // ClsPub.curCName.
        AddFile NewCaseFile = new AddFile();
        NewCaseFile.Cat_Subject = MName;
        NewCaseFile.Cat_Suffix = ".htm";
        NewCaseFile.Cat_ToFolderID = CID;
        NewCaseFile.Catalog.Author = ClsPub.curCName;
        NewCaseFile.Catalog.FileDate = DateTime.Now.ToString("yyyy-MM-dd");
        NewCaseFile.Catalog.MjID = 8;
        NewCaseFile.Catalog.Emergency = "普通";
        NewCaseFile.Catalog.Tag = "";
        // For an MName of "Weekly", the description becomes "【Weekly】会议文件".
        NewCaseFile.Catalog.Description = "【" + MName + "】会议文件";

        return NewCaseFile.Add_Catalog();
    }
    public long NewFile(long CID, MRoomInfo dbroom)
    {
        AddFile NewCaseFile = new AddFile();
        NewCaseFile.Cat_Subject = dbroom.MName;
        NewCaseFile.Cat_Suffix = ".htm";
        NewCaseFile.Cat_ToFolderID = CID;
        NewCaseFile.Catalog.Author = GetUcn();
        NewCaseFile.Catalog.FileDate = DateTime.Now.ToString("yyyy-MM-dd");
        NewCaseFile.Catalog.MjID = 8;
        NewCaseFile.Catalog.Emergency = "普通";
        NewCaseFile.Catalog.Tag = "";
        NewCaseFile.Catalog.Description = "【" + dbroom.MName + "】会议文件";

        return NewCaseFile.Add_Catalog();

    }
    /// <summary>
    /// 归档时添加其他字段
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public void addOF2(long CID, string mname, string starttime,string endtime,string desc)
    {
        // This narrows the CID to Int32, so IDs beyond the int range throw.
        Int32 cid = Convert.ToInt32(CID);
        Otherfield(cid, "会议名称", mname);
        // When desc equals the marker "3Hmis系统会议", the times are skipped and the marker is stored
        // as the remark instead.
        if (desc != "3Hmis系统会议")
        {
            Otherfield(cid, "开始时间", starttime);
            Otherfield(cid, "结束时间", endtime);
        }
        else
        {
            string newdesc = "3Hmis系统会议";
            Otherfield(cid, "会议备注", newdesc);
        }

    }
    public void addOF(long CID, MRoomInfo dbroom)
    {
        Int32 cid = Convert.ToInt32(CID);
        string mname = dbroom.MName;
        string starttime, endtime, desc, notes;
        // A null date string converts to DateTime.MinValue. The short date format follows the
        // server's current culture.
        starttime = Convert.ToDateTime(dbroom.StartDate).ToShortDateString();
        endtime = Convert.ToDateTime(dbroom.EndDate).ToShortDateString();
        desc = dbroom.Description;
        notes = ChatUtility.GetContent(dbroom.MNews);
        Otherfield(cid, "会议名称", mname);
        // The name and description are always written; the times and notice are written only when
        // the description is not the marker text.
        Otherfield(cid, "描述", desc);
        if (desc != "3Hmis系统会议")
        {
            Otherfield(cid, "开始时间", starttime);
            Otherfield(cid, "结束时间", endtime);
            Otherfield(cid, "通告", notes);
        }
        

    }
    public void Otherfield(Int64 ID, string Name, string Value)
    {
        // Writes a single named field. Each call opens its own connection, with type "1" and
        // sub-items "0".
        ZaltaTro.ClTo_U.Cls_UpdateOtherField U = new ZaltaTro.ClTo_U.Cls_UpdateOtherField();
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection DBConn = uc.GetSqlDBconn();
        U.CID = ID;
        U.OperationUid = uc.UserUID;
        U.Password = uc.UserPsw;
        U.Name = Name;
        U.OfType = "1";
        U.SubItems = "0";
        U.Value = Value;
        U.UpdateOtherField(ref DBConn);
        DBConn.Close();
    }

    public void ClearOtherField(Int64 CID)
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection DBConn = new SqlConnection();
        DBConn = uc.GetSqlDBconn();

        // Removes the entry's fields through the caller's credentials, so the following addOF
        // calls start from an empty set.
        ZaltaTro.ClTo_C.Cls_ClearOtherField of = new ZaltaTro.ClTo_C.Cls_ClearOtherField();
        of.CID = CID;
        of.OperationUid = uc.UserUID;
        of.Password = uc.UserPsw;
        of.ClearOtherField(ref  DBConn);
        DBConn.Close();         
    }

    
    public long addExt(long CID, int MID)
    {
        string mcontents = RecordHTML(MID);
        // The size is the GB2312 byte count, not the character count. For example, "会议" takes 4
        // bytes.
        byte[] DBuf = System.Text.Encoding.GetEncoding("gb2312").GetBytes(mcontents);
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        ZaltaTro.ClTo_A.Cls_AddFile_Ext f = new ZaltaTro.ClTo_A.Cls_AddFile_Ext();
        f.OperationUid = uc.UserUID;
        f.Password = uc.UserPsw;

        f.CID = CID;
        f.Subject = "会议记录";
        f.FileDate = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"); ;
        f.Size = DBuf.Length;
        f.Suffix = ".htm";
        SqlConnection DBConn = new SqlConnection();
        DBConn = uc.GetSqlDBconn();
        // The extension row must be registered before the content bytes are written by
        // NewFile_Html.
        DataTable dt = f.AddFile_Ext(ref DBConn);
        DBConn.Close();
        NewFile_Html(CID, DBuf);
        // Returns the ID from the first row of the result. The stored content itself was keyed on
        // CID above.
        long nID = Convert.ToInt32(dt.Rows[0]["ID"]);
        return nID;

    }

    public long NewFile_Html(long nID, byte[] Buf)
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection DBConn = new SqlConnection();
        DBConn = uc.GetSqlDBconn();
        // Writes the buffer as ".htm" content for nID in "Files_Ext"; nID is returned unchanged.
        ZaltaTro.ClToMod.rsToBin(ref Buf, nID, uc.UserUID, ".htm", "Files_Ext", DBConn, "", 1);
        DBConn.Close();
        DBConn = null;
        return nID;
    }

    public string RecordHTML(int MID)
    {

        MRecordInfo DBrecord = new MRecordInfo();
        RoomRecordOperate Roomtest = new RoomRecordOperate();
        DBrecord.MID = MID;
        // Renders every record of meeting MID as a single HTML string.
        return Roomtest.AllRecordHTML(DBrecord);

    }

    public string getAllPath(long cid)
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection DBConn = new SqlConnection();
        DBConn = uc.GetSqlDBconn();
        Cls_GetAllPath c = new Cls_GetAllPath();
        c.CID = cid;
        // Builds the full folder path text of cid, which callers send after the comma in their
        // results.
        string result = c.GetAllPath(DBConn);
        DBConn.Close();
        return result;

    }

    /// <summary>
    /// The same lookup as getAllPath, exposed through Ajax so the roomgd tree script can show the
    /// path.
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public string getAllPath2(long cid)
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection DBConn = new SqlConnection();
        DBConn = uc.GetSqlDBconn();
        Cls_GetAllPath c = new Cls_GetAllPath();
        c.CID = cid;
        string result = c.GetAllPath(DBConn);
        DBConn.Close();
        return result;

    }

    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public string getFileName(long cid)
    {
        CatalogBase cb = new CatalogBase();
        DataTable dt = cb.GetCatalog(cid);
        // Joins the subject and suffix, so "Weekly" with ".htm" gives "Weekly.htm".
        return Convert.ToString(dt.Rows[0]["Subject"]) + Convert.ToString(dt.Rows[0]["Suffix"]);
    }

    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public void MoveDrCatalog(long cid, long pid)
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        string sv = uc.SerSVName;
        string db = uc.SerDBName;
        DrEdit de = new DrEdit();
        // Moves the catalog entry cid under pid on the server and database that UserConn reports.
        de.MoveDrCatalog(sv,db, cid, pid);
        
    }
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public Boolean GetRight_add(int CID)
    {
        SqlConnection DBConn = new SqlConnection();
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        DBConn = uc.GetSqlDBconn();
        Cls_GetRight GR = new Cls_GetRight();
        GR.ID = CID;
        GR.OperationUid = uc.UserUID;
        GR.Password = uc.UserPsw;
        GR.GetRight(ref DBConn);
        // CanNewFile is set by GetRight, so it is read only after that call.
        Boolean returnstr = GR.CanNewFile;
        DBConn.Close();
        return returnstr;

    }
    public string GetUcn()
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        // The current user's name, written as the Author of each new file.
        return uc.UserCName;
    }
}
