/*
 * Shows which catalog file a chat room is linked to and lets the page save room data as an
 * attachment to that file. Page_Load reads the room id from the "r" query string, looks up the
 * room's CID and shows the file's subject and full path, or red placeholders and an alert when no
 * file is set. The page's CID travels through the hidden field to the Ajax call addExt. addExt
 * renders one of three HTML snapshots, creates an attachment record and then writes the bytes
 * under the sequence that record returned.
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
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_A;
using ZaltaTro;
using GARRAVEX.UserConn;
using GARRAVEX.Catalog;

public class ChatNew_room_gd_new : System.Web.UI.Page
{
    protected HtmlGenericControl b_subject;
    protected HtmlGenericControl Mfilepath;
    protected HtmlGenericControl Mrecordsize;
    protected HtmlGenericControl div_gd_new;
    protected HtmlGenericControl div_ot_opr;
    protected HtmlInputButton but_confirmgd;
    protected HtmlInputHidden hid_cid;
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        // Registration exposes the AjaxMethod-marked addExt to client script on this page.
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_room_gd_new));
		
		int MID = Convert.ToInt32(Request.QueryString["r"]);
        Chat.ChatNew.MRoomInfo roominfo = new Chat.ChatNew.MRoomInfo();
        Chat.ChatNew.RoomOperate roomOpe = new Chat.ChatNew.RoomOperate();
		roominfo.MID = MID;
        roomOpe.GetRoomInfo(roominfo);
        // A CID of 0 means the room has no linked file, so the startup script warns the user and
        // calls the client function exitGD.
        if (roominfo.CID == 0)
        {
          b_subject.InnerHtml = "<FONT color=red>(空)</FONT>";
          Mfilepath.InnerHtml = "<FONT color=red>(空)</FONT>";
          Page.RegisterStartupScript("key", "<script>alert('未设置对应文件！');exitGD();</script>");
        }
        else
        {
          b_subject.InnerText = getFileInfo_subject(Convert.ToInt64(roominfo.CID));
          Mfilepath.InnerText = GetFilepath(Convert.ToInt64(roominfo.CID));
        }
        // This runs in both branches, so the hidden field holds "0" when no file is linked.
        hid_cid.Value = Convert.ToString(roominfo.CID);
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public long addExt(long CID, int MID, string recordStartDate, string recordEndDate, string type)
    {
        string datastr = string.Empty;
        string subject = string.Empty;
        // An unmatched type leaves both strings empty, so an empty attachment with an empty
        // subject is still created.
        switch (type)
        {
            case "record":
                datastr = RecordHTML(MID, recordStartDate, recordEndDate);
                subject = "会议记录(" + recordStartDate + "至" + recordEndDate + ")";
                break;
            case "news":
                datastr = MNewsHTML(MID);
                subject = "会议公告";
                break;
            case "members":
                datastr = RoomMembersHTML(MID);
                subject = "会议成员";
                break;
        }
        // Size comes from the GB2312 byte count, not the character count. For example, the subject
        // "会议成员" is 4 characters but 8 bytes.
        byte[] databytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(datastr);

        UserConn userConn = new UserConn();
       
        Cls_AddFile_Ext myext = new Cls_AddFile_Ext();
        myext.OperationUid = userConn.UserUID;
        myext.Password = userConn.UserPsw;
        myext.CID = CID;
        myext.Subject = subject;
        myext.FileDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");//当前时间为创建时间
        myext.Size = databytes.Length;//获取文件大小
        myext.Suffix = ".htm";
        SqlConnection mySqlConn = new SqlConnection();
        mySqlConn = userConn.GetSqlDBconn();
        // The attachment record must exist first, because its returned row supplies the Sequence
        // that the data write below is keyed on.
        DataTable oRetVal = myext.AddFile_Ext(ref mySqlConn);
        mySqlConn.Close();
        // Only the first returned row is read, for both Sequence and ID.
        short seq = Convert.ToInt16(oRetVal.Rows[0]["Sequence"]);
        NewFile_Html(CID, databytes, seq);
        // ID is converted to Int32 and then widened to the long return type.
        return Convert.ToInt32(oRetVal.Rows[0]["ID"]); 
    }

    public long NewFile_Html(long nID, byte[] Buf, short sequence)
    {
        UserConn userConn = new UserConn();
        SqlConnection mySqlConn = new SqlConnection();
        mySqlConn = userConn.GetSqlDBconn();
        // The sequence is passed twice, once as an int and once as a short. The data is stored as
        // an ".htm" attachment in "Files_Ext" for the same nID given to AddFile_Ext.
        ClToMod.rsToBin(ref Buf, nID, userConn.UserUID, ".htm", "Files_Ext", mySqlConn, Convert.ToInt32(sequence), "", sequence); // 保存文件数据
        mySqlConn.Close();
        mySqlConn = null;
        return nID;//返回该nID
    }

    public string RecordHTML(int MID, string recordStartDate, string recordEndDate)
    {
        Chat.ChatNew.MRecordInfo recordInfo = new Chat.ChatNew.MRecordInfo();
        Chat.ChatNew.RoomRecordOperate recordOperate = new Chat.ChatNew.RoomRecordOperate();
        recordInfo.MID = MID;
        return recordOperate.AllRecordHTML(recordInfo, recordStartDate, recordEndDate);
    }
    public string MNewsHTML(int MID)
    {
        Chat.ChatNew.MRoomInfo roomInfo = new Chat.ChatNew.MRoomInfo();
        Chat.ChatNew.RoomOperate roomOpe = new Chat.ChatNew.RoomOperate();
        roomInfo.MID = MID;
        roomOpe.GetRoomInfo(roomInfo);
        string datastr = Chat.ChatNew.ChatUtility.GetContent(roomInfo.MNews);
        // An empty rendered announcement is replaced with a placeholder, so the news attachment is
        // not left blank.
        if (datastr == string.Empty)
        {
            datastr = "【未有会议公告】";
        }
        return datastr;
    }

    public string RoomMembersHTML(int MID)
    {
        Chat.ChatNew.MMembersInfo memberinfo = new Chat.ChatNew.MMembersInfo();
        memberinfo.MID = MID;
        Chat.ChatNew.RoomMemberOperate memberOperate = new Chat.ChatNew.RoomMemberOperate();
        return memberOperate.MembersHTML2(memberinfo);
    }

    public string GetFilepath(long CID)
    {
        UserConn userConn = new UserConn();
        SqlConnection mySqlConn = new SqlConnection();
        //调用GetSqlDBconn方法获取数据库连接对象并且打开，该方法返回定义的SqlConnection对象
        mySqlConn = userConn.GetSqlDBconn();
        //实例化基本操作类
        Cls_GetAllPath PathN = new Cls_GetAllPath();
        //给基本属性赋值
        PathN.CID = CID;
        //调用GetAllPath方法传入打开的连接对象
        string allpath = PathN.GetAllPath(mySqlConn);
        mySqlConn.Close();
        return allpath;
    }

    public string getFileInfo_subject(long cid)
    {
        string subject = string.Empty;
        CatalogBase catalogBase = new CatalogBase();
        DataTable dtCatalog = catalogBase.GetCatalog(cid);
        // When the catalog lookup returns no rows, the subject stays an empty string and the page
        // shows blank text.
        if (dtCatalog.Rows.Count > 0)
        {
            subject = Convert.ToString(dtCatalog.Rows[0]["Subject"]);
        }
        return subject;
    }
}
