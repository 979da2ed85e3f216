/*
 * Handles a chat client's requests. Page_Load reads the action parameter and passes control to one
 * handler, which reads its own query-string arguments and writes a plain-text reply with
 * Response.Write. Rooms and memberships go through the RoomOperate and RoomMemberOperate helpers,
 * using the page's shared MRoomInfo and MMembersInfo objects. Messages are saved with
 * RoomRecordOperate and ChatUtility.WriteContent. Live state, such as online users, buffered text
 * and pending private-chat invitations, sits in the shared Global.Engine object, and room users
 * are keyed there as "room,uid" strings. The posting handlers stop when the sender's uid differs
 * from ClsPub.curUID, and picture posts move temp images into the database before their text is
 * stored.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Text;
using System.Data.SqlClient;
using System.IO;

using GARRAVEX.UserConn;
using ZaltaTro;

using System.Text.RegularExpressions;

namespace Chat.ChatNew.Server
{
    public partial class Server : System.Web.UI.Page
    {
        /// <summary>
        /// Shared by the handlers of one request: they set dbroom.MID before calling oproom, and
        /// later read values such as MCName or MID back from the same object.
        /// </summary>
        private MRoomInfo dbroom = new MRoomInfo();
        private RoomOperate oproom = new RoomOperate();

        /// <summary>
        /// Handlers set MID before MemberExist and MUID before Add, so the one object carries both
        /// values into Add.
        /// </summary>
        private MMembersInfo dbmember = new MMembersInfo();
        private RoomMemberOperate opmember = new RoomMemberOperate();

        /// <summary>
        /// Used only by processRoomShowList.
        /// </summary>
        private ChatOperate opchat = new ChatOperate();

        protected override void OnInit(EventArgs e)
        {
            InitializeComponent();
            base.OnInit(e);
        }

        private void InitializeComponent()
        {
        }

        /// <summary>
        /// The blank check trims the action, but the switch compares the raw value. So a padded
        /// value, an unknown action or a missing one matches no case and leaves the response body
        /// empty.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            if (Request["action"] != null && Request["action"].Trim() != "")
            {
                switch (Request["action"])
                {
                    case "LoginRoom": processLoginRoom(); break;
                    case "LoginChatPerson": processLoginChatPerson(); break;

                    case "PostMsg": processPostMsg(); break;
                    case "PostPicMsg": processPostPicMsg(); break;
                    case "PostPersonMsg": processPostPersonMsg(); break;
                    case "PostPersonPicMsg": processPostPersonPicMsg(); break;
                    case "GetMsg": processGetMsg(); break;
                    case "GetPersonMsg": processGetPersonMsg(); break;
                    case "UserList": processUserList(); break;

                    case "RoomShowList": processRoomShowList(); break;

                    case "SetChatPerson": processSetChatPerson(); break;
                    case "AcceptChatPerson": processAcceptChatPerson(); break;
                    case "RefuseChatPerson": processRefuseChatPerson(); break;

                    case "ExitChatPerson": processExitChatPerson(); break;

                    case "ExitRoom": processExitRoom(); break;

                    case "DelRoom": processDelRoom(); break;

                    case "GetMsgMusic": processGetMsgMusic(); break;
                    case "GetMsgMusic2": processGetMsgMusic2(); break;

                    case "GetMsgBox": processGetMsgBox(); break;

                    case "GetRecord": processGetRecord(); break;
                    case "GetRecord2": processGetRecord2(); break;

                    case "GetRecordSize": processGetRecordSize(); break;
                }
            }
        }

        /// <summary>
        /// Joins user uid to room r. If AllowAnyOne is true and the user is not a member, it writes
        /// whatever AllowAnyOne left in dbroom.MCName and stops. Otherwise a user who is not yet a
        /// member is added when AllowAnyOne is false. Then the user is registered in the engine
        /// under "r,uid", unless a ping already exists for that key, and "1" is written.
        /// </summary>
        protected void processLoginRoom()
        {
            int MID = Convert.ToInt32(Request.QueryString["r"]);
            string MUID = Request.QueryString["uid"];
            string MCName = Request.QueryString["ucname"];

            // The display name is URL-decoded once more here before the engine stores it.
            string nCName = HttpUtility.UrlDecode(MCName);

            dbroom.MID = MID;
            bool isAllowAnyOne = oproom.AllowAnyOne(dbroom, Convert.ToInt32(MUID));
            dbmember.MID = MID;
            bool isMemberExist = opmember.MemberExist(dbmember, Convert.ToInt32(MUID));

            // MUID is set only after the MemberExist call, so the Add below gets both room and
            // user.
            dbmember.MUID = Convert.ToInt32(MUID);

            string str;

            // not private room. but not a member. then return room name
            if (isAllowAnyOne)
            {
                str = dbroom.MCName;

                if (isMemberExist==false)
                {
                    Response.Write(str);
                    return;
                }
            }
            //also private room. then checking member exist
            else
            {
                if (isMemberExist==false)
                    opmember.Add(dbmember);
            }

            // The key has the form "MID,MUID": room 12 and user 7 give "12,7". The posting and
            // exit handlers build the same form.
            StringBuilder sb = new StringBuilder();
            sb.Append(Convert.ToString(MID));
            sb.Append(",");
            sb.Append(MUID);
            string guid = sb.ToString();

            // AddUser is skipped when the engine already has a ping entry for this key, for
            // example on a repeated login.
            if (Global.Engine.PingExists(guid) == false)
            {
                Global.Engine.AddUser(MUID, nCName, MID);
            }

            Response.Write("1");
        }

        /// <summary>
        /// Redirects to Chat.aspx. It puts s unchanged at the start of the query string, followed
        /// by r and t. A missing s, r or t makes ToString throw before the redirect.
        /// </summary>
        protected void processLoginChatPerson()
        {
            string s = Request.QueryString["s"].ToString();
            string r = Request.QueryString["r"].ToString();
            string t = Request.QueryString["t"].ToString();

            Response.Redirect("Chat.aspx?" + s + "&r=" + r + "&t=" + t);
        }

        /// <summary>
        /// Posts a public room message. The query must have exactly six parameters, u, t and r
        /// among them, and rn carries the room name. The record row is added first to get its CRID
        /// and CreateDate. Then the decoded text is written as that record's content, and the
        /// engine buffer gets the text with the record date.
        /// </summary>
        protected void processPostMsg()
        {
            // Any parameter count other than six ends the request with an empty body.
            if (Request.QueryString.Count != 6) { return; }
            if (Request.QueryString["u"] == null) { return; }
            if (Request.QueryString["t"] == null) { return; }
            if (Request.QueryString["r"] == null) { return; }

            int MID = Convert.ToInt32(Request.QueryString["r"]);
            string MUID = Request.QueryString["u"];
            string MText = Request.QueryString["t"];
            string MName = Request.QueryString["rn"];

            string mtext = HttpUtility.UrlDecode(MText);
            string mname = HttpUtility.UrlDecode(MName);

            StringBuilder sb = new StringBuilder();
            sb.Append(Convert.ToString(MID));
            sb.Append(",");
            sb.Append(MUID);
            // Only the logged-in user may post as uid u; on a mismatch the handler returns with no
            // output. A non-numeric u throws here.
            if (Convert.ToInt32(MUID) != ClsPub.curUID) return;

            if (mtext == string.Empty)
            {
                Response.Write("");
                return;
            }
            // The sender is accepted when its "room,uid" key exists in the engine as a guid or,
            // failing that, as a ping. Picture posts check only the guid.
            if (Global.Engine.GuidExists(sb.ToString()) == false)
            {
                if (Global.Engine.PingExists(sb.ToString()) == false)
                    return;
            }

            MRecordInfo R_info = new MRecordInfo();
            R_info.MID = MID;
            R_info.MName = mname;
            R_info.SenderUID = Convert.ToInt32(MUID);
            R_info.TargetUID = 0;

            RoomRecordOperate op = new RoomRecordOperate();
            // The code reads CRID and CreateDate from R_info right after RecordAdd, so RecordAdd
            // must run first. WriteContent then stores the text under that CRID.
            op.RecordAdd(R_info);
            Int64 Sid = R_info.CRID;
            string date = R_info.CreateDate;

            ChatUtility.WriteContent("MRecord", Sid, Convert.ToInt32(MUID), mtext);

            Global.Engine.AddText(MUID, mtext, MID, date);
        }

        /// <summary>
        /// Same checks and record creation as processPostMsg, but without the empty-text check or
        /// the ping fallback. Image tags pointing into FileTemp are rewritten before the content is
        /// written and sent to the engine.
        /// </summary>
        protected void processPostPicMsg()
        {
            if (Request.QueryString.Count != 6) { return; }
            if (Request.QueryString["u"] == null) { return; }
            if (Request.QueryString["t"] == null) { return; }
            if (Request.QueryString["r"] == null) { return; }

            int MID = Convert.ToInt32(Request.QueryString["r"]);
            string MUID = Request.QueryString["u"];
            string MText = Request.QueryString["t"];
            string MName = Request.QueryString["rn"];

            string mtext = HttpUtility.UrlDecode(MText);
            string mname = HttpUtility.UrlDecode(MName);

            StringBuilder sb = new StringBuilder();
            sb.Append(Convert.ToString(MID));
            sb.Append(",");
            sb.Append(MUID);
            if (Convert.ToInt32(MUID) != ClsPub.curUID) return;
            if (Global.Engine.GuidExists(sb.ToString()) == false)
                return;

            MRecordInfo R_info = new MRecordInfo();
            R_info.MID = MID;
            R_info.MName = mname;
            R_info.SenderUID = Convert.ToInt32(MUID);
            R_info.TargetUID = 0;

            RoomRecordOperate op = new RoomRecordOperate();
            op.RecordAdd(R_info);
            // The negated record id is used to save and number the images: CRID 345 gives -345.
            // The content itself is still written under the positive CRID.
            Int64 Sid = -R_info.CRID;
            string date = R_info.CreateDate;

            // Must run after RecordAdd because the images are keyed by the negated id. The
            // rewritten HTML, not the raw text, is then stored and broadcast.
            mtext = GetInnerHTML_hasImg(Sid, mtext);
            ChatUtility.WriteContent("MRecord", R_info.CRID, Convert.ToInt32(MUID), mtext);

            Global.Engine.AddText(MUID, mtext, MID, date);
        }

        /// <summary>
        /// Stores a private message from s to t in room r. Either side may be a web-service id of
        /// the form "ws-&lt;uid&gt;-&lt;nnn&gt;". The record uses the numeric uid taken from it,
        /// but the engine gets the original r, t and s strings, so the live conversation stays
        /// keyed by the prefixed ids.
        /// </summary>
        protected void processPostPersonMsg()
        {
            string MID = Request.QueryString["r"];
            string TargetUID = Request.QueryString["t"];
            string MUID = Request.QueryString["s"];
            string MName = Request.QueryString["rn"];
            string MText = Request.QueryString["c"];

            string mtext = HttpUtility.UrlDecode(MText);
            string mname = HttpUtility.UrlDecode(MName);

            string webUID = string.Empty;
            string targetUID = string.Empty;

            // Example: s = "ws-42-007" splits into "ws", "42" and "007", so webUID becomes "42".
            // If both sides start with the prefix, only s is unpacked.
            if (MUID.StartsWith("ws-") == true)
            {
                string[] arr = MUID.Split( new Char[] { '-' });

                webUID = arr[1];
                targetUID = TargetUID;
            }
            else if (TargetUID.StartsWith("ws-") == true)
            {
                string[] arr = TargetUID.Split(new Char[] { '-' });

                targetUID = arr[1];
                webUID = MUID;
            }
            else
            {
                webUID = MUID;
                targetUID = TargetUID;
            }
            // The check compares the unpacked uid, so a web-service sender must still be the
            // current user.
            if (Convert.ToInt32(webUID) != ClsPub.curUID) return;

            MRecordInfo R_info = new MRecordInfo();
            R_info.MID = Convert.ToInt32(MID);
            R_info.MName = mname;
            R_info.SenderUID = Convert.ToInt32(webUID);
            R_info.TargetUID = Convert.ToInt32(targetUID);

            RoomRecordOperate op = new RoomRecordOperate();
            op.RecordAdd(R_info);
            Int64 Sid = R_info.CRID;
            string date = R_info.CreateDate;

            ChatUtility.WriteContent("MRecord", Sid, Convert.ToInt32(webUID), mtext);

            // The engine gets the raw MID, TargetUID and MUID values, prefixes included, not the
            // unpacked uids.
            Global.Engine.AddPersonText(MID, TargetUID, MUID, mtext, date);
        }
        /// <summary>
        /// Private-message version of processPostPicMsg. Id unpacking and the current-user check
        /// work as in processPostPersonMsg. Images are moved into the database under the negated
        /// record id before the content is written and sent to the engine.
        /// </summary>
        protected void processPostPersonPicMsg()
        {
            string MID = Request.QueryString["r"];
            string TargetUID = Request.QueryString["t"];
            string MUID = Request.QueryString["s"];
            string MName = Request.QueryString["rn"];
            string MText = Request.QueryString["c"];

            string mtext = HttpUtility.UrlDecode(MText);
            string mname = HttpUtility.UrlDecode(MName);

            string webUID = string.Empty;
            string targetUID = string.Empty;

            if (MUID.StartsWith("ws-") == true)
            {
                string[] arr = MUID.Split(new Char[] { '-' });

                webUID = arr[1];
                targetUID = TargetUID;
            }
            else if (TargetUID.StartsWith("ws-") == true)
            {
                string[] arr = TargetUID.Split(new Char[] { '-' });

                targetUID = arr[1];
                webUID = MUID;
            }
            else
            {
                webUID = MUID;
                targetUID = TargetUID;
            }
            if (Convert.ToInt32(webUID) != ClsPub.curUID) return;

            MRecordInfo R_info = new MRecordInfo();
            R_info.MID = Convert.ToInt32(MID);
            R_info.MName = mname;
            R_info.SenderUID = Convert.ToInt32(webUID);
            R_info.TargetUID = Convert.ToInt32(targetUID);

            RoomRecordOperate op = new RoomRecordOperate();
            op.RecordAdd(R_info);
            Int64 Sid = -R_info.CRID;
            string date = R_info.CreateDate;

            mtext = GetInnerHTML_hasImg(Sid, mtext);

            ChatUtility.WriteContent("MRecord", R_info.CRID, Convert.ToInt32(webUID), mtext);

            Global.Engine.AddPersonText(MID, TargetUID, MUID, mtext, date);
        }

        /// <summary>
        /// Poll for room messages. It sets the engine's room, muid and recordNum, then reads
        /// RoomChatCount and BufferText. Nothing is written when the client's chatCount equals the
        /// engine count. For example, client 10 and engine 10 give an empty reply, while engine 12
        /// gives "12", the separator literal and the buffered text.
        /// </summary>
        protected void processGetMsg()
        {
            int MID = Convert.ToInt32(Request.QueryString["r"]);
            int MUID = Convert.ToInt32(Request.QueryString["u"]);
            int chatCount = Convert.ToInt32(Request.QueryString["chatCount"]);

            // The engine is one shared object whose results depend on the selectors set just
            // before. Setting and reading inside one lock keeps another request from changing room
            // or muid between the two steps.
            lock (Global.Engine)
            {
                Global.Engine.room = MID;
                Global.Engine.muid = MUID;
                Global.Engine.recordNum = chatCount;

                if (Global.Engine.RoomChatCount != chatCount)
                {
                    Response.Write(Global.Engine.RoomChatCount + "@#<$%>~^&~*" + Global.Engine.BufferText);
                }
            }
        }

        /// <summary>
        /// Poll for a private chat. Under the same lock, RoomPensonChatCount for the r, t and s
        /// strings is compared with chatCount. When they differ, the count, PersonBufferText and
        /// lastRecord are written, joined by the separator used in processGetMsg.
        /// </summary>
        protected void processGetPersonMsg()
        {
            string MID = Convert.ToString(Request.QueryString["r"]);
            string targetUID = Convert.ToString(Request.QueryString["t"]);
            string MUID = Convert.ToString(Request.QueryString["s"]);

            int chatCount = Convert.ToInt32(Request.QueryString["chatCount"]);

            lock (Global.Engine)
            {
                Global.Engine.recordNum = chatCount;

                if (Global.Engine.RoomPensonChatCount(MID, targetUID, MUID) != chatCount)
                {
                    Response.Write(Global.Engine.RoomPensonChatCount(MID, targetUID, MUID) + "@#<$%>~^&~*" + Global.Engine.PersonBufferText + "@#<$%>~^&~*" + Global.Engine.lastRecord);
                }
            }
        }

        /// <summary>
        /// Writes the engine's user list for room r. The room selector is set and read under the
        /// lock for the same reason as in processGetMsg.
        /// </summary>
        protected void processUserList()
        {
            int MID = Convert.ToInt32(Request.QueryString["r"]);

            lock (Global.Engine)
            {
                Global.Engine.room = MID;
                Response.Write(Global.Engine.UserList);
            }
        }

        /// <summary>
        /// Writes whatever opchat.RoomListShow builds for user u.
        /// </summary>
        protected void processRoomShowList()
        {
            int MUID = Convert.ToInt32(Request.QueryString["u"]);

            Response.Write(opchat.RoomListShow(MUID));
        }

        /// <summary>
        /// Starts a private chat request from s to t in room r. Room ids -1, -2 and -3 stand for
        /// named system rooms: each is looked up by name or created, and r is replaced by its real
        /// id. For -2 and -3 the sender also becomes a member and s becomes a ws- id. If the engine
        /// has no such chat yet, the invitation is registered and a record row for sender and
        /// target is added; otherwise "0" is written.
        /// </summary>
        protected void processSetChatPerson()
        {
            string MID = Request.QueryString["r"];
            string MIDTo = Request.QueryString["t"];
            string MIDFrom = Request.QueryString["s"];

            UserFunction uf = new UserFunction();
            // The sender's display name is looked up while s is still numeric, before it may be
            // rewritten into the ws- form.
            string MCName = uf.CTo_CName(Convert.ToInt32(MIDFrom));

            string MName = "";
            bool isSystem = false;
            bool isWeb = false;

            switch (MID)
            {
                case "-1":  //miremex online
                    MName = "mireMexOnline";
                    isSystem = true;
                    break;

                case "-2":  //销售
                    MName = "WebService-Xs";
                    isSystem = true;
                    isWeb = true;
                    break;

                case "-3":  //技术
                    MName = "WebService-Js";
                    isSystem = true;
                    isWeb = true;
                    break;

                default:
                    break;
            }

            if (isSystem)
            {
                // When SystemRoomExist returns true, the code reads the room id from dbroom.MID.
                // Otherwise the return value of AddSystemRoom is used as the id.
                if (oproom.SystemRoomExist(dbroom, MName))
                {
                    MID = Convert.ToString(dbroom.MID);
                }
                else
                {
                    MID = Convert.ToString(oproom.AddSystemRoom(dbroom, MName));
                }
            }

            if (isWeb)
            {
                dbmember.MID = Convert.ToInt32(MID);
                bool isMemberExist = opmember.MemberExist(dbmember, Convert.ToInt32(MIDFrom));

                dbmember.MUID = Convert.ToInt32(MIDFrom);
                if (isMemberExist == false)
                    opmember.Add(dbmember);


                // Next(1000) gives 0 to 999, padded to three digits: user 42 with a draw of 7
                // becomes "ws-42-007".
                Random r = new Random();
                int ss = r.Next(1000);

                MIDFrom = "ws-" + MIDFrom + "-" + ss.ToString("000");
            }
            // Everything below runs only for a chat the engine did not already have. System rooms
            // get "1,<room id>,<from id>" so the client learns the real room and its own possibly
            // prefixed id; ordinary rooms get just "1".
            bool isExists = Global.Engine.ChatPersonExists(MID, MIDTo, MIDFrom, MName);
            if (!isExists)
            {
                
                if (isWeb)
                {
                    Global.Engine.AddAoCount(MIDFrom);
                }

                if (isSystem)
                {
                    Response.Write("1," + MID + "," + MIDFrom);
                }
                else
                {
                    Response.Write("1");
                }

                Global.Engine.SetChatMsg(MID, MIDTo, MIDFrom, MName);
                Global.Engine.LoginChatPerson(MID, MIDTo, MIDFrom, MCName, "set");

                // Only room -1 adds membership here; the web-service rooms already did so above,
                // before the id was prefixed.
                if (isSystem && !isWeb)
                {
                    dbmember.MID = Convert.ToInt32(MID);
                    bool isMemberExist = opmember.MemberExist(dbmember, Convert.ToInt32(MIDFrom));

                    dbmember.MUID = Convert.ToInt32(MIDFrom);
                    if (isMemberExist == false)
                        opmember.Add(dbmember);
                }

                MRecordInfo R_info = new MRecordInfo();
                R_info.MID = Convert.ToInt32(MID);

                // The record needs a numeric uid, so the prefix and random suffix are stripped:
                // "ws-42-007" gives 42.
                if (MIDFrom.StartsWith("ws") == true)
                {
                    string[] arr = MIDFrom.Split(new Char[] { '-' });

                    MIDFrom = arr[1];
                }

                R_info.SenderUID = Convert.ToInt32(MIDFrom);
                R_info.TargetUID = Convert.ToInt32(MIDTo);

                RoomRecordOperate op = new RoomRecordOperate();
                op.RecordAdd(R_info);
            }
            else
            {
                Response.Write("0");
            }
        }
        /// <summary>
        /// Accepts an invitation. For system room ids, the real room id is looked up by name,
        /// written as the reply, and the sender s is made a member of that room. The engine then
        /// logs the pair in with "accept" and drops the pending invitation. For ordinary rooms this
        /// handler writes nothing itself.
        /// </summary>
        protected void processAcceptChatPerson()
        {
            string MID = Request.QueryString["r"];
            string MIDTo = Request.QueryString["t"];
            string MIDFrom = Request.QueryString["s"];

            UserFunction f = new UserFunction();
            string MCName = f.CTo_CName(Convert.ToInt32(MIDFrom));
            string MName = "";
            bool isSystem = false;

            switch (MID)
            {
                case "-1":  //miremex online
                    isSystem = true;
                    MName = "mireMexOnline";
                    break;

                case "-2":  //销售
                    isSystem = true;
                    MName = "WebService-Xs";
                    break;

                case "-3":  //技术
                    isSystem = true;
                    MName = "WebService-Js";
                    break;

                default:
                    break;
            }
            if (isSystem)
            {
                // Unlike processSetChatPerson, the system room is only looked up here, not
                // created.
                MID = Convert.ToString( oproom.GetSystemRoomID(MName));
                Response.Write(MID);

                dbmember.MID = Convert.ToInt32(MID);
                bool isMemberExist = opmember.MemberExist(dbmember, Convert.ToInt32(MIDFrom));

                dbmember.MUID = Convert.ToInt32(MIDFrom);
                if (isMemberExist == false)
                    opmember.Add(dbmember);
            }

            Global.Engine.LoginChatPerson(MID, MIDTo, MIDFrom, MCName, "accept");
            Global.Engine.RemoveChatMsg(MID, MIDTo, MIDFrom, MName);
        }
        /// <summary>
        /// Works like processAcceptChatPerson without the membership step. It resolves system ids,
        /// writes the real id, then reports the refusal to the engine and removes the pending
        /// invitation, both using the resolved room id.
        /// </summary>
        protected void processRefuseChatPerson()
        {
            string MID = Request.QueryString["r"];
            string MIDTo = Request.QueryString["t"];
            string MIDFrom = Request.QueryString["s"];

            UserFunction f = new UserFunction();
            string MCName = f.CTo_CName(Convert.ToInt32(MIDFrom));
            string MName = "";
            bool isSystem = false;

            switch (MID)
            {
                case "-1":  //miremex online
                    isSystem = true;
                    MName = "mireMexOnline";
                    break;

                case "-2":  //销售
                    isSystem = true;
                    MName = "WebService-Xs";
                    break;

                case "-3":  //技术
                    isSystem = true;
                    MName = "WebService-Js";
                    break;

                default:
                    break;
            }
            if (isSystem)
            {
                MID = Convert.ToString( oproom.GetSystemRoomID(MName));
                Response.Write(MID);
            }
            Global.Engine.RefuseChatPerson(MID, MIDTo, MIDFrom, MCName);
            Global.Engine.RemoveChatMsg(MID, MIDTo, MIDFrom, MName);
        }

        /// <summary>
        /// Here r is a real room id, so the system-room tag for the engine is taken from the stored
        /// room name, not from a negative id. Any other name leaves the tag empty.
        /// </summary>
        protected void processExitChatPerson()
        {
            string MID = Request.QueryString["r"];
            string MIDTo = Request.QueryString["t"];
            string MIDFrom = Request.QueryString["s"];

            string MName = "";

            MRoomInfo room = new MRoomInfo();
            RoomOperate op = new RoomOperate();
            room.MID = Convert.ToInt32(MID);
            op.GetRoomInfo(room);

            switch (room.MName)
            {
                case "3Hmis在线用户交流":
                    MName = "mireMexOnline";
                    break;

                case "3Hmis在线销售咨询":
                    MName = "WebService-Xs";
                    break;

                case "3Hmis在线技术支持":
                    MName = "WebService-Js";
                    break;
            }
            Global.Engine.ExitChatPerson(MID, MIDTo, MIDFrom, MName);
        }
        /// <summary>
        /// Removes the "r,u" entry from the engine's room only when that key exists as a guid.
        /// Either way, nothing is written to the response.
        /// </summary>
        protected void processExitRoom()
        {
            int MID = Convert.ToInt32(Request.QueryString["r"].ToString());
            int MUID = Convert.ToInt32(Request.QueryString["u"].ToString());

            MMembersInfo Minfo = new MMembersInfo();
            Minfo.MID = MID;
            Minfo.MUID = MUID;

            MRoomInfo Rinfo = new MRoomInfo();
            Rinfo.MID = MID;

            StringBuilder sb = new StringBuilder();
            sb.Append(MID);
            sb.Append(",");
            sb.Append(MUID);

            if (Global.Engine.GuidExists(sb.ToString()))
            {
                Global.Engine.ExitRoom(MID, Convert.ToString(sb.ToString()));
            }
        }

        /// <summary>
        /// Deletes room r only when the owner MUID loaded by GetRoomInfo equals the current user;
        /// otherwise it returns silently.
        /// </summary>
        protected void processDelRoom()
        {
            int MID = Convert.ToInt32(Request.QueryString["r"]);

            MRoomInfo Rinfo = new MRoomInfo();
            Rinfo.MID = MID;

            RoomOperate op = new RoomOperate();
            op.GetRoomInfo(Rinfo);
            if (Rinfo.MUID != ClsPub.curUID) return;
            op.RoomDel(Rinfo);
        }

        /// <summary>
        /// Both music handlers pass u to the engine unchanged and write back the string it returns.
        /// </summary>
        protected void processGetMsgMusic()
        {
            string MID = Request.QueryString["u"];
            Response.Write(Global.Engine.MsgMusic(MID));
        }

        protected void processGetMsgMusic2()
        {
            string MIDTo = Request.QueryString["u"];
            Response.Write(Global.Engine.MsgMusic2(MIDTo));
        }

        /// <summary>
        /// Maps system room ids to their tag as the other handlers do, leaving it empty for
        /// ordinary rooms. It then writes the engine's message box for that id and user u, without
        /// resolving the id to a real room.
        /// </summary>
        protected void processGetMsgBox()
        {
            string MID = Request.QueryString["r"];
            string MIDFrom = Request.QueryString["u"];
            string MName = "";

            switch (MID)
            {
                case "-1":  //miremex online
                    MName = "mireMexOnline";
                    break;

                case "-2":  //销售
                    MName = "WebService-Xs";
                    break;

                case "-3":  //技术
                    MName = "WebService-Js";
                    break;
            }

            Response.Write(Global.Engine.MsgBox(MID, MIDFrom, MName));
        }

        // 公共聊天的查询
        protected void processGetRecord()
        {
            // The type value all, group or person picks the query, and view picks admin or
            // general. An unknown type writes nothing. Group and person also write nothing for any
            // view other than admin or general, while all passes any view to GetRecord.
            RoomRecordOperate op = new RoomRecordOperate();
            MRecordInfo R_info = new MRecordInfo();


            int MID = Convert.ToInt32(Request.QueryString["r"]);
            R_info.MID = MID;
            int pageID = Convert.ToInt32(Request.QueryString["pageId"]);

            string queryType = Convert.ToString(Request.QueryString["type"]);
            string view = Convert.ToString(Request.QueryString["view"]);
            dbroom.MID = MID;
            // For an admin view, the request ends with no output when the room fails to load or
            // its owner is not the current user. Because of short-circuiting, the owner is
            // compared only after a successful load.
            if (view == "admin" && (!oproom.GetRoomInfo(dbroom) || dbroom.MUID != ClsPub.curUID)) return;
            switch (queryType)
            {
                case "all":
                    {
                        Response.Write(op.GetRecord(R_info, pageID, "all", view));
                    }; break;

                case "group":
                    {
                        if (view == "admin")
                        {
                            Response.Write(op.GetRecord(R_info, pageID, "group", view));
                        }
                        else if (view == "general")
                        {
                            Response.Write(op.GetRecord(R_info, pageID, "group", view));
                        }

                    }; break;

                case "person":
                    {
                        string MID1 = Convert.ToString(Request.QueryString["m1"]);
                        string MID2 = Convert.ToString(Request.QueryString["m2"]);

                        // Person queries accept ws- ids and keep only the uid part: "ws-42-007"
                        // becomes "42". A non-numeric result throws in ToInt32 below.
                        if (MID1.StartsWith("ws-") == true)
                        {
                            string[] arr = MID1.Split(new Char[] { '-' });
                            MID1 = arr[1];
                        }
                        if (MID2.StartsWith("ws-") == true)
                        {
                            string[] arr = MID2.Split(new Char[] { '-' });
                            MID2 = arr[1];
                        }

                        R_info.Member1 = Convert.ToInt32(MID1);
                        R_info.Member2 = Convert.ToInt32(MID2);

                        if (view == "admin")
                        {
                            Response.Write(op.GetRecord(R_info, pageID, "person", view));
                        }
                        else if (view == "general")
                        {
                            Response.Write(op.GetRecord(R_info, pageID, "person", view));
                        }                        


                    }; break;
            }
        }

        /// <summary>
        /// Search version of processGetRecord with the same admin check. Admin group and person
        /// queries go to GetRecord2 with decoded m1, m2 and keyword values and raw sdate and edate
        /// strings. General views and type all use the plain GetRecord without these filters. Here
        /// m1 and m2 are passed as decoded strings, with no ws- unpacking.
        /// </summary>
        protected void processGetRecord2()
        {
            RoomRecordOperate op = new RoomRecordOperate();
            MRecordInfo R_info = new MRecordInfo();


            int MID = Convert.ToInt32(Request.QueryString["r"]);
            R_info.MID = MID;
            int pageID = Convert.ToInt32(Request.QueryString["pageId"]);

            string queryType = Convert.ToString(Request.QueryString["type"]);
            string view = Convert.ToString(Request.QueryString["view"]);
            dbroom.MID = MID;
            if (view == "admin" && (!oproom.GetRoomInfo(dbroom) || dbroom.MUID != ClsPub.curUID)) return;

            string M1Name = HttpUtility.UrlDecode(Convert.ToString(Request.QueryString["m1"]));
            string M2Name = HttpUtility.UrlDecode(Convert.ToString(Request.QueryString["m2"]));

            string keyword = HttpUtility.UrlDecode(Convert.ToString(Request.QueryString["keyword"]));
            string sdate = Convert.ToString(Request.QueryString["sdate"]);
            string edate = Convert.ToString(Request.QueryString["edate"]);

            switch (queryType)
            {
                case "all":
                    {
                        Response.Write(op.GetRecord(R_info, pageID, "all", view));
                    }; break;

                case "group":
                    {
                        if (view == "admin")
                        {                            
                            Response.Write(op.GetRecord2(R_info, pageID, "group", view, M1Name, M2Name, keyword, sdate, edate));
                        }
                        else if (view == "general")
                        {
                            Response.Write(op.GetRecord(R_info, pageID, "group", view));
                        }

                    }; break;

                case "person":
                    {
                        if (view == "admin")
                        {
                            Response.Write(op.GetRecord2(R_info, pageID, "person", view, M1Name, M2Name, keyword, sdate, edate));
                        }
                        else if (view == "general")
                        {
                            Response.Write(op.GetRecord(R_info, pageID, "person", view));
                        }                        


                    }; break;
            }
        }

        /// <summary>
        /// Reports how large room r's full history is as HTML, counted in gb2312-encoded bytes,
        /// followed by a comma and the date-range text from GetRecordDatescope. An empty history
        /// gives "0Byte".
        /// </summary>
        protected void processGetRecordSize()
        {
            MRecordInfo R_info = new MRecordInfo();
            RoomRecordOperate op = new RoomRecordOperate();
            R_info.MID = Convert.ToInt32(Request.QueryString["r"]);

            byte[] bytes = System.Text.Encoding.GetEncoding("gb2312").GetBytes(op.AllRecordHTML(R_info));
            int intFileLength = bytes.Length;
            string fileLength = "0Byte";
            // Units step by powers of 1024, and values are rounded to four decimals: 500 bytes
            // give "500Byte", 1536 give "1.5KB", and 2000 give 1.953125 rounded to "1.9531KB".
            if (intFileLength < 1024)
            {
                fileLength = Convert.ToString(intFileLength) + "Byte";
            }
            else if (intFileLength >= 1024 && intFileLength < 1048576)
            {
                fileLength = Convert.ToString(Math.Round((decimal)intFileLength / new decimal(1024), 4)) + "KB";
            }
            else if (intFileLength >= 1048576 && intFileLength < 1073741824)
            {
                fileLength = Convert.ToString(Math.Round((decimal)intFileLength / new decimal(1048576), 4)) + "MB";
            }
            else
            {
                fileLength = Convert.ToString(Math.Round((decimal)intFileLength / new decimal(1073741824), 4)) + "GB";
            }

            string sdate = op.GetRecordDatescope(R_info);

            Response.Write(fileLength + "," + sdate);

        }


        #region 执行图片处理，日记、库存盘点、传票

        //执行图片处理
        public string GetInnerHTML_hasImg(Int64 nId, string content_innerHTML)
        {
            // Group 2 captures the opening quote, so \2 requires the same quote to close the src;
            // group 3 is the src value containing /FileTemp/. Each matched file that still exists
            // under ../FileTemp is saved to the database. Its src text is then replaced by a
            // getImgData.aspx URL carrying nId, the id SaveImg returns and the image number.
            string pattern = @"(<img[^>]*src=(['""]?))([^'""<]*/FileTemp/.[^'"">]*)(\2[^>]*>)";
            MatchCollection mc = Regex.Matches(content_innerHTML, pattern, RegexOptions.IgnoreCase);

            // Numbering continues after the images already stored for nId: with 2 existing rows,
            // the first new image is number 2, then 3. s advances only for files that were found.
            Int16 s = Convert.ToInt16(Geti(nId));
            string Url1 = HttpContext.Current.Request.ApplicationPath + @"/file/";
            string oImgName;
            string oPath;
            int n;
            foreach (Match m in mc)
            {
                oImgName = Path.GetFileName(m.Groups[3].Value);
                oPath = Server.MapPath("../FileTemp/" + oImgName);

                if (System.IO.File.Exists(oPath) == true)
                {
                    n = SaveImg(oPath, nId, s);
                    // Replace changes every copy of this src in the content. A repeated image is
                    // therefore saved once, and later matches are skipped because SaveImg has
                    // already deleted the file.
                    content_innerHTML = content_innerHTML.Replace(m.Groups[3].Value, Url1 + "getImgData.aspx?dayBookID=" + nId.ToString() + "&BID=" + n + "&Xtype=ReadDBImg&ImgID=DBRmtimgNo." + s.ToString());
                    s++;
                }
            }



            return content_innerHTML;

        }

        //保存图片路径

        private int SaveImg(string Filepath, Int64 DayBookID, Int16 i)
        {
            // Streams the temp file into the database through ClToMod.rsToBin under the given id
            // and the name "DBRmtimgNo.<i>", and returns the int it gives. The stream is closed
            // before File.Delete because the file cannot be deleted while it is still open.
            UserConn uc = new UserConn();
            SqlConnection oConn = uc.GetSqlDBconn();

            //图片
            FileStream oSqlStream = File.OpenRead(Filepath);
            int oBadBookImgPara = ClToMod.rsToBin(oSqlStream, DayBookID, uc.UserUID, Path.GetExtension(Filepath), "DAYBOOKIMG", oConn, "DBRmtimgNo." + i.ToString(), Convert.ToInt16(0));
            oSqlStream.Close();
            System.IO.File.Delete(Filepath);
            oConn.Close();
            oConn = null;
            return oBadBookImgPara;
        }

        /// <summary>
        /// Counts the DayBookImg rows stored for the given id by running a GetFileContent query
        /// with ID 0 and the current user's credentials. The count seeds the image numbering in
        /// GetInnerHTML_hasImg.
        /// </summary>
        private int Geti(Int64 BadBookId)//查询图片
        {
            ZaltaTro.ClTo_G.Cls_GetFileContent ocls = new ZaltaTro.ClTo_G.Cls_GetFileContent();
            UserConn oUser = new UserConn();
            SqlConnection oConn = oUser.GetSqlDBconn();
            ocls.CID = BadBookId;
            ocls.ID = 0;
            ocls.TableName = "DayBookImg";
            ocls.OperationUid = oUser.UserUID;
            ocls.Password = oUser.UserPsw;
            DataTable oTable1 = ocls.GetFileContent(oConn);
            oConn.Close();
            return oTable1.Rows.Count;
        }
        #endregion
   }
}
