/*
 * Adds invited members to the chat room given by the Mid query value. On load it sets up the user
 * tree control for multi-select with groups. On click it reads the checked users from form field
 * ckb and the checked groups from ckb_g. Each user is added directly, and each group is expanded
 * through GroupMembers into user ids that are added one by one.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Text;
using Chat.ChatNew;
using ZaltaTro;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClToMod;

/// <summary>
/// Directions：添加聊天室邀请的成员
/// </summary>
public partial class ChatNew_Default2 : System.Web.UI.Page
{
    protected void Page_Load(object sender, System.EventArgs e)
    {
        // Convert.ToInt32 yields 0 when Mid is absent and throws FormatException when it is not
        // numeric.
        int Mid = Convert.ToInt32(Request.QueryString["Mid"]);
        UserGTree_chat1._OneSelect = false;
        UserGTree_chat1._Onclick = "";
        UserGTree_chat1._ChatroomID = Mid;
        UserGTree_chat1._GroupNullTip = "该组用户已全部添加";
        UserGTree_chat1._CheckUser = "chatmember";
        UserGTree_chat1._FindUser = false;
        UserGTree_chat1._OneSelect = false;
        UserGTree_chat1._CanGroup = true;
        UserGTree_chat1._InnerHeight = 250;
    }
    protected void Button1_ServerClick1(object sender, System.EventArgs e)
    {
        string sl_uids;
        string ch_uids;

        sl_uids = ChatUtility.strNotNullValue(Request.Form["ckb"]);     //单个人员
        ch_uids = ChatUtility.strNotNullValue(Request.Form["ckb_g"]);   //群组

        MMembersInfo objinfo = new MMembersInfo();
        objinfo.MID = Convert.ToInt32(Request.QueryString["Mid"]);
        RoomMemberOperate objoperate = new RoomMemberOperate();

        // With nothing checked, the tree is only closed and the parent form is not resubmitted.
        if (sl_uids == string.Empty && ch_uids == string.Empty)
        {
            this.Page.RegisterStartupScript("key", "<script>closeUTree();</script>");
            return;
        }

        if (sl_uids != string.Empty)
        {
            // Expects comma-separated integers. For example, "3,5" adds user 3 and then user 5.
            string[] arrUID = sl_uids.Split(',');
            for (int i = 0; i < arrUID.Length; i++)
            {
                // The same objinfo is reused for every call: MID stays fixed and only MUID changes
                // before each Add.
                objinfo.MUID = Convert.ToInt32(arrUID[i]);
                objoperate.Add(objinfo);
            }
        }

        if (ch_uids != string.Empty)
        {
            string[] arrUID = ch_uids.Split(',');
            for (int i = 0; i < arrUID.Length; i++)
            {

                string UIDS = GroupMembers(Convert.ToInt32(arrUID[i]));
                // RemoveEmptyEntries lets a group with no members yield an empty array, so nothing
                // is added for it.
                string[] gUIDs = UIDS.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                for (int j = 0; j < gUIDs.Length; j++)
                {
                    objinfo.MUID = Convert.ToInt32(gUIDs[j]);
                    objoperate.Add(objinfo);
                }
            }
        }

        //注：刷新父窗口
        this.Page.RegisterStartupScript("key", "<script>closeUTree();parent.document.forms[0].submit();</script>");
    }

    /// <summary>
    /// Joins the Uid column of the group's member rows with commas. For example, rows 4, 7 and 9
    /// give "4,7,9", and no rows give "".
    /// </summary>
    public string GroupMembers(int GroupId)
    {
        SqlConnection myConnection = new SqlConnection();
        GARRAVEX.UserConn.UserConn myUserConn = new GARRAVEX.UserConn.UserConn();
        myConnection = myUserConn.GetSqlDBconn();
        Cls_GetGroupMembers getMembers = new Cls_GetGroupMembers();
        getMembers.GroupUid = GroupId;
        getMembers.OperationUid = ClsPub.curUID;
        getMembers.Password = ClsPub.Password;
        System.Data.DataTable value = getMembers.GetGroupMembers(ref myConnection);
        StringBuilder s = new StringBuilder();
        foreach (System.Data.DataRow row in value.Rows)
        {
            // Comparing each row's index with the last index keeps a trailing comma off the
            // result.
            if (value.Rows.IndexOf(row) != value.Rows.Count - 1)
            {
                s.Append(Convert.ToString(row["Uid"]) + ",");
            }
            else
            {
                s.Append(Convert.ToString(row["Uid"]));
            }
        }
        return s.ToString();
    }
}
