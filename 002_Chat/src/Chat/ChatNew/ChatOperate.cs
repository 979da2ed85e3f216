/*
 * Tracks chat-room presence and builds the room list shown to one user. Online and Outline follow
 * the same steps: change the member's state through RoomMemberOperate, recount that member's room,
 * and write the count back through RoomOperate. RoomListShow reads all rooms, seeds the list once
 * if it is empty, and appends one formatted entry for each room that is open now, not filtered
 * out, and enterable by the user.
 */
using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Specialized;
using System.Web;
using ZaltaTro;
using Chat.ChatNew;

namespace Chat.ChatNew
{
	/// <summary>
	/// ChatOperate 的摘要说明。
	/// </summary>
	public class ChatOperate 
	{
		StringCollection chat;
		public ChatOperate()
		{
			chat = new StringCollection();
		}

		#region 会议在线的类
		/// <summary>
		/// 用户上线
		/// </summary>
		/// <param name="member">上线用户</param>
		public void Online(MMembersInfo member,MRoomInfo room)
		{
			RoomMemberOperate memberOp = new RoomMemberOperate();
			RoomOperate roomOp = new RoomOperate();
			memberOp.SetOnline(member);
            // The count is taken after SetOnline, so it includes this member. The room is changed
            // in place, so the caller's object also holds the new count.
            room.OnlineUserCount = memberOp.OnlineCount(member);
            roomOp.OnlinecountUpdate(room);
        }
        
        /// <summary>
        /// 用户下线
        /// </summary>
        /// <param name="member">下线用户</param>
        public void Outline(MMembersInfo member, MRoomInfo room)
        {
            RoomMemberOperate memberOp = new RoomMemberOperate();
            RoomOperate roomOp = new RoomOperate();
            memberOp.SetOutline(member);
            room.OnlineUserCount = memberOp.OnlineCount(member);
            roomOp.OnlinecountUpdate(room);
		}
		#endregion
		//列出会议列表
		public string RoomListShow(int uid)
		{
			MRoomInfo room = new MRoomInfo();
			MMembersInfo member = new MMembersInfo();
			RoomOperate roomOp = new RoomOperate();
			RoomMemberOperate memberOp = new RoomMemberOperate();
			DataTable dtRoom = roomOp.GetRoomListShow(room);
			// An empty table triggers IntRoomlist and one re-read. If that still returns no rows,
			// the loop runs zero times and an empty string is returned.
			if(dtRoom.Rows.Count==0)
			{
				roomOp.IntRoomlist();
				dtRoom = roomOp.GetRoomListShow(room);
			}
			StringBuilder sb = new StringBuilder();
			string mname=null;;
			int mid = 0;//会议id
			int roomonline = 0;
			string mdesc = null;//会议简介
			short secret = 0;//保密性判断；
			foreach(DataRow drRoom in dtRoom.Rows)
			{
                // Both times are formatted to whole seconds and parsed back, so fractions are
                // dropped and the window is inclusive at both ends: with EndDate 10:00:00, a
                // request at 10:00:00.7 still lists the room.
                string nowdate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                string startdate = Convert.ToDateTime(drRoom["StartDate"]).ToString("yyyy-MM-dd HH:mm:ss");
                string enddate = Convert.ToDateTime(drRoom["EndDate"]).ToString("yyyy-MM-dd HH:mm:ss");
                if (DateTime.Parse(nowdate) >= DateTime.Parse(startdate) && DateTime.Parse(nowdate) <= DateTime.Parse(enddate))
                {
                    bool mayenter = true;
                    mid = Convert.ToInt32(drRoom["MID"]);
                    mname = Convert.ToString(drRoom["MName"]);
                    secret = Convert.ToInt16(drRoom["IsSecrets"]);
                    int muid = Convert.ToInt32(drRoom["MUID"]);
                    // The owner (MUID) sees a secret room without a check; anyone else must pass
                    // MemberExist for that room.
                    if (secret == 1 && uid != muid)
                    {
                        member.MID = mid;
                        mayenter = memberOp.MemberExist(member, uid);//会议是否具有保密性。
                    }
                    if (Convert.ToString(drRoom["MDesc"]) != "3Hmis系统会议")
                    {
                        if (mayenter)
                        {
                            // The online figure comes from the running engine, not from the
                            // OnlineUserCount written by Online and Outline.
                            roomonline = Global.Engine.RoomUsersCount(mid);
                            if (drRoom["MDesc"].ToString() == string.Empty)
                            {
                                mdesc = "";
                            }
                            else
                            {
                                mdesc = Convert.ToString(drRoom["MDesc"]);
                            }
                            // Name and description are HTML-encoded before filling roomentranfmt,
                            // whose placeholders take id, name, count and description in that
                            // order.
                            sb.Append(string.Format(ConstConfig.roomentranfmt, mid, HttpUtility.HtmlEncode(mname), roomonline, HttpUtility.HtmlEncode(mdesc)));
                        }
                    }
                }
			}
			return sb.ToString();
		}

	}
}
