/*
 * Handles a chat page's background requests: Page_Load reads the "action" parameter, runs at most
 * one handler, and then flushes whatever that handler wrote. Handlers that change state (login,
 * logout, timeout, posting text or picture messages) go through the DBBox instance. Handlers that
 * report room counts, member lists and messages go through the MemBox instance. The current user's
 * id and display name always come from ClsPub, never from the request. Room ids, targets and
 * paging values come from request parameters. A blank or unrecognised action produces an empty
 * response.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.UI;
using System.Web.Configuration;
using System.Data.SqlClient;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.SessionState;
using System.Drawing.Imaging;
using System.Text;
using Chat.ChatCls;

public partial class Chat_Server : System.Web.UI.Page
{
    /// <summary>
    /// Every handler that uses one of these fields first reassigns it from GetInstance, and only
    /// one handler runs per request, so no value is carried from one handler to another.
    /// </summary>
    DBBox db;
    MemBox mb;

    private void Page_Load(object sender, System.EventArgs e)
    {
        // With buffering on, each handler's Response.Write calls are held and sent together at the
        // Flush at the end of Page_Load.
        Response.BufferOutput = true;

        // A missing or whitespace-only action skips the switch entirely, and an action matching no
        // case falls through the switch, so both leave the response empty.
        if (Request["action"] != null && Request["action"].Trim() != "")
        {
            switch (Request["action"])
            {
                case "GetLogin":
                    this.processLogin();
                    break;

                case "GetRefresh":
                    this.processGetRefresh();
                    break;

                case "AddGeneralMessage":
                    this.processAddGenMessage();
                    break;

                case "AddPictureMessage":
                    this.processAddPicMessage();
                    break;

                case "GetUserList1":
                    this.processGetUserList1();
                    break;
                case "GetUserList2":
                    this.processGetUserList2();
                    break;
                case "GetActionUser":
                    this.processGetActionUser();
                    break;
                case "GetLogout":
                    this.processLogout();
                    break;
                case "GetTimeout":
                    this.processTimeout();
                    break;
                case "GetRoomName":
                    this.processGetRoomName();
                    break;
                case "GetRoomList":
                    this.processGetRoomList();
                    break;
                case "GetLogInMessage":
                    this.processGetLoginMessage();
                    break;
                case "GetLastMessage":
                    this.processGetLastMessage();
                    break;
                case "GetRoomOnline":
                    this.processGetRoomOnline();
                    break;
                case "GetRoomsCount":
                    this.processGetRoomsCount();
                    break;
            }
        }

        Response.Flush();
    }

    // 处理用户登录

    protected void processLogin()
    {
        // Replies "count|id", the room's online count then cu.ID; for example, five users online
        // and an id of 42 give "5|42".
        db = DBBox.GetInstance();
        ChatUser cu = new ChatUser(ClsPub.curUID);
        // A missing RoomID becomes 0, because Convert.ToInt32 returns 0 for a null string; a
        // non-numeric value throws FormatException.
        cu.RoomID = Convert.ToInt32(Request["RoomID"]);
        cu.UserUID = ClsPub.curUID;
        cu.UserName = ClsPub.curCName;
        ChatRoom cr = db.LogInMeeting(cu);      // 会议室已登录的人数
        Response.Write(cr.OnLineUserCount + "|" + cu.ID);
    }

    protected void processGetRefresh()
    {
        mb = MemBox.GetInstance();
        Hashtable room_users = mb.RoomsOnlie;
        // Builds a JSON-style object of room id to count by string concatenation; keys 1 and 3
        // with counts 4 and 0 give {"1":4,"3":0}. Keys and values must be boxed ints or the casts
        // throw InvalidCastException.
        string js_arr = "{";
        foreach (int k in room_users.Keys)
        {
            js_arr = js_arr + "\"" + k + "\":" + (int)room_users[k] + ",";
        }
        // TrimEnd drops the comma left after the last pair; an empty table yields "{}".
        js_arr = js_arr.TrimEnd(',');
        js_arr += "}";
        Response.Write(js_arr);
    }

    protected void processLogout()
    {
        db = DBBox.GetInstance();
        // RoomID may hold several ids separated by commas, e.g. "2,7" logs the user out of rooms 2
        // and 7. A missing RoomID throws on ToString, and an empty entry as in "2,,7" throws
        // FormatException.
        string rids = Request["RoomID"].ToString();
        string[] rids_arr = rids.Split(',');
        for (int i = 0; i < rids_arr.Length; i++)
        {
            ChatUser cu = new ChatUser(ClsPub.curUID);
            cu.RoomID = Convert.ToInt32(rids_arr[i]);
            cu.UserUID = ClsPub.curUID;
            cu.UserName = ClsPub.curCName;
            db.LogOutMeeting(cu);
        }
    }

    protected void processTimeout()
    {
        // Builds the same user record as logout, but for a single room, and passes it to
        // TimeOutMeeting.
        db = DBBox.GetInstance();
        ChatUser cu = new ChatUser(ClsPub.curUID);
        cu.RoomID = Convert.ToInt32(Request["RoomID"]);
        cu.UserUID = ClsPub.curUID;
        cu.UserName = ClsPub.curCName;
        db.TimeOutMeeting(cu);
    }
    protected void processGetRoomName()
    {
        db = DBBox.GetInstance();
        Response.Write(db.RoomName);
    }
    protected void processGetRoomList()
    {
        db = DBBox.GetInstance();
        Response.Write(db.strRoomList);

    }
    protected void processGetRoomsCount()
    {
        mb = MemBox.GetInstance();
        Response.Write(mb.RoomsCount);
    }
    protected void processGetRoomOnline()
    {
        int roomID = Convert.ToInt32(Request["RoomID"]);

        mb = MemBox.GetInstance();

        Response.Write(mb.GetRoomOnline(roomID));
    }
    protected void processGetLoginMessage()
    {
        int roomID = Convert.ToInt32(Request["RoomID"]);
        int ChaterUID = Convert.ToInt32(Request["ChaterUID"]);
        // RoomNAME must be present even though the reply depends only on roomID, since ToString on
        // a missing value throws NullReferenceException.
        string roomName = Request["RoomNAME"].ToString();


        StringBuilder sb = new StringBuilder();

        mb = MemBox.GetInstance();
        sb.Append(mb.strMessageList(roomID));

        Response.Write(sb.ToString());
    }

    protected void processGetLastMessage()
    {
        mb = MemBox.GetInstance();
        int roomID = Convert.ToInt32(Request["RoomID"]);
        int ChaterUID = Convert.ToInt32(Request["ChaterUID"]);
        int targetUID = Convert.ToInt32(Request["TargetUID"]);
        // Convert.ToBoolean accepts "true" or "false" in any case and turns a missing value into
        // false; any other text throws FormatException.
        bool isWhisper = Convert.ToBoolean(Request["IsWhisper"]);
        long maxClientMsgID = Convert.ToInt64(Request["ClientMsgID"]);
        string msg = string.Empty;
        // For a whisper request, messages are fetched only when ChaterUID equals TargetUID,
        // otherwise the reply is empty; non-whisper requests always fetch.
        if (isWhisper)
        {
            if (ChaterUID == targetUID)
                msg = mb.strLastMessage(roomID, maxClientMsgID);
        }
        else
        {
            msg = mb.strLastMessage(roomID, maxClientMsgID);
        }

        Response.Write(msg);
    }

    protected void processAddGenMessage()
    {
        // Stores a text message and, only when AddMessage returns true, writes it back as one HTML
        // list item.
        db = DBBox.GetInstance();
        int toUID = Convert.ToInt32(Request["TargetUID"]);
        int roomID = Convert.ToInt32(Request["RoomID"]);
        string roomName = Request["RoomName"].ToString();
        string msg_content = Request["Message"].ToString();
        string msg = string.Empty;
        bool isWhisper = Convert.ToBoolean(Request["IsWhisper"]);

        int mid = db.intLastMsgId(roomID);

        ChatMessage chatmsg = new ChatMessage
        {
            TargetUID = toUID,
            SenderUID = ClsPub.curUID,
            SenderCName = ClsPub.curCName,
            MName = roomName,
            MID = roomID,
            Content = msg_content,
            MessageType = "Custom",
            IsWhisper = isWhisper,
            CreateDate = DateTime.Now.ToString("yyy-MM-dd HH:mm:ss")
        };

        // The fragment is assembled after the insert, so it uses whatever ID and CreateDate
        // chatmsg holds once AddMessage has returned.
        bool rta = db.AddMessage(chatmsg);

        //取出消息
        if (toUID == 0)
            msg = string.Format("<img src=\"images/chater.gif\"><font color=\"0066ff\">{0}</font>:", HttpUtility.HtmlEncode(chatmsg.SenderCName));
        else
            msg = string.Format("<img src=\"images/chater.gif\"><font color=\"0066ff\">{0}</font> 对 <img src=\"images/chater.gif\"><font color=\"0066ff\">{1}</font>说:",
                    HttpUtility.HtmlEncode(chatmsg.SenderCName), HttpUtility.HtmlEncode(chatmsg.TargetCName));
        // Only the typed text is HTML-encoded here, after the prefix markup is built, so tags the
        // user typed are shown as literal text.
        msg_content = msg + HttpUtility.HtmlEncode(msg_content);

        // Placeholders: {0} is the fixed class "usermsg", {1} the sid from chatmsg.ID, {2} the
        // prefix plus text, {3} the timestamp in italics, and {4} the sender's uid.
        msg_content = string.Format("<li class=\"{0}\" uid=\"{4}\" sid=\"{1}\">{2}&nbsp;&nbsp;<I>{3}</I></li>",
                                    "usermsg", chatmsg.ID, msg_content, chatmsg.CreateDate, chatmsg.SenderUID);
        if (rta)
            Response.Write(msg_content);
    }

    /// <summary>
    /// 这里返回的消息需要跟SignalR中广播的消息同样格式： 
    /// 不区分uid，应为所有@我的人都要能看到被@人前的头像图片和名称
    /// 处理图片消息 CSS for a line doesn't need to differenciate by uid  
    /// </summary>
    protected void processAddPicMessage()
    {
        db = DBBox.GetInstance();
        int toUID = Convert.ToInt32(Request["TargetUID"]);  // 被@人的uid
        int roomID = Convert.ToInt32(Request["RoomID"]);
        string roomName = Request["RoomName"].ToString();
        string msg_Content = Request["MsgHiddenBox"].ToString();
        bool isWhisper = Convert.ToBoolean(Request["IsWhisper"]);
        string msg = string.Empty;

        // The id passed to the filter is the negated value of one past the room's last message id;
        // a last id of 41 gives -42.
        int recid = -(db.intLastMsgId(roomID) + 1); //日志编号,采用负数，表示图片类型的消息记录

        // The posted files and the hidden-box text go through FilterHtmlStr, and its Postil
        // becomes the stored content. Unlike the text handler, no further encoding is applied
        // before it enters the fragment.
        msg_Content = ChatUtility.FilterHtmlStr(Request.Files, msg_Content, recid).Postil;  //过滤掉消息内容中的HTML标签

        ChatMessage chatmsg = new ChatMessage();
        chatmsg.TargetUID = toUID;
        chatmsg.SenderUID = ClsPub.curUID;
        chatmsg.SenderCName = ClsPub.curCName;
        chatmsg.MName = roomName;
        chatmsg.MID = roomID;
        chatmsg.Content = msg_Content;
        chatmsg.MessageType = "Custom";
        chatmsg.IsWhisper = isWhisper;
        chatmsg.CreateDate = DateTime.Now.ToString("yyy-MM-dd HH:mm:ss");

        bool rta = db.AddMessage(chatmsg);

        //取出消息
        if (toUID == 0)
            msg = string.Format("<img src=\"images/chater.gif\"><font color=\"0066ff\">{0}</font>:", HttpUtility.HtmlEncode(chatmsg.SenderCName));
        else
            msg = string.Format("<img src=\"images/chater.gif\"><font color=\"0066ff\">{0}</font> 对 <img src=\"images/chater.gif\"><font color=\"0066ff\">{1}</font>说:",
                    HttpUtility.HtmlEncode(chatmsg.SenderCName), HttpUtility.HtmlEncode(chatmsg.TargetCName));
        //图片消息
        msg_Content = msg + msg_Content;

        // Uses the same list-item layout as the text handler, so both kinds of message render
        // alike.
        msg_Content = string.Format("<li class=\"{0}\" uid=\"{4}\" sid=\"{1}\">{2}&nbsp;&nbsp;<I>{3}</I></li>",
                                    "usermsg", chatmsg.ID, msg_Content, chatmsg.CreateDate, chatmsg.SenderUID);
        if (rta)
            Response.Write(msg_Content);
    }

    protected void processGetUserList1()
    {
        // These handlers read only the query string, whereas Request[] elsewhere also sees form
        // values; any missing value becomes 0.
        int roomID = Convert.ToInt32(Request.QueryString["RoomID"]);
        int chaterUID = Convert.ToInt32(Request.QueryString["ChaterUID"]);
        int maxMemberId = Convert.ToInt32(Request.QueryString["maxMemberId"]);
        int membersCount = Convert.ToInt32(Request.QueryString["membersCount"]);

        mb = MemBox.GetInstance();

        Response.Write(mb.strMemberList1(roomID, chaterUID, maxMemberId, membersCount));

    }
    protected void processGetUserList2()
    {
        int roomID = Convert.ToInt32(Request.QueryString["RoomID"]);
        int chaterUID = Convert.ToInt32(Request.QueryString["ChaterUID"]);
        int maxMemberId = Convert.ToInt32(Request.QueryString["maxMemberId"]);
        int membersCount = Convert.ToInt32(Request.QueryString["membersCount"]);

        mb = MemBox.GetInstance();

        Response.Write(mb.strMemberList2(roomID, chaterUID, maxMemberId, membersCount));

    }
    protected void processGetActionUser()
    {
        int roomID = Convert.ToInt32(Request.QueryString["RoomID"]);
        int chaterUID = Convert.ToInt32(Request.QueryString["ChaterUID"]);
        // Takes the same values as the member-list handlers plus DelMid. In the call, maxMemberId
        // is passed before delMid.
        int delMid = Convert.ToInt32(Request.QueryString["DelMid"]);
        int maxMemberId = Convert.ToInt32(Request.QueryString["maxMemberId"]);
        int membersCount = Convert.ToInt32(Request.QueryString["membersCount"]);

        mb = MemBox.GetInstance();

        Response.Write(mb.strActionMember(roomID, chaterUID, maxMemberId, delMid, membersCount));
    }

    #region Web 窗体设计器生成的代码

    /// <summary>
    /// InitializeComponent attaches Page_Load to the Load event before the base initialisation
    /// runs.
    /// </summary>
    override protected void OnInit(EventArgs e)
    {
        // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        InitializeComponent();
        base.OnInit(e);
    }

    /// <summary>
    /// 设计器支持所需的方法 - 不要使用代码编辑器修改
    /// 此方法的内容。
    /// </summary>
    private void InitializeComponent()
    {
        this.Load += new System.EventHandler(this.Page_Load);
    }
    #endregion
}
