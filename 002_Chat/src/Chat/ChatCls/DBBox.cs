using System;
using System.Collections;
using System.Data;
using System.Web;
using System.Runtime.CompilerServices;
using System.Runtime.Remoting.Messaging;
/*
 本文件包含了聊天室模块的方法
 包括：
 --- 加入聊天室
 --- 退出聊天室 
 --- 获得指定聊天室的所有聊天内容
 --- 检查聊天用户是否已经加入了一个聊天室.
 */
namespace Chat.ChatCls
{
	/// <summary>
	/// 聊天服务器对象，主要提供聊天服务功能。
	/// </summary>
	public class DBBox:DbBoxOperate,IDBBox,IDisposable
	{
		//线程侦听
		private AlarmEventHandler alarmHandlers;
		/// <summary>
		/// The add and remove accessors are synchronized, so concurrent subscribers can't lose each
		/// other's handlers when the delegate is rebuilt.
		/// </summary>
		public event AlarmEventHandler Alarm
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{ 
				alarmHandlers += value; 
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				alarmHandlers -= value;
			}
		}
		protected virtual void OnAlarm (AlarmEventArgs e) 
		{ 
			// alarmHandlers already holds AlarmChange from the constructor, so it stays non-null unless every
			// handler is removed.
			if(alarmHandlers != null) 
			{
				alarmHandlers(this,e); 
			}
		}
		/// <summary>
		/// One shared instance for the whole application. Every chat page works through the same
		/// object.
		/// </summary>
		private static DBBox dbbox; 
		/// <summary>
		/// The constructor is private, so GetInstance is the only way to get a DBBox.
		/// </summary>
		private DBBox()
		{
			// The instance subscribes its own AlarmChange handler, so every OnAlarm call reaches
			// it.
			alarmHandlers += new AlarmEventHandler(AlarmChange);
		}
		#region 公共方法

        /// <summary>
        /// 获得DBBox的对象
        /// </summary>
        /// <returns></returns>
        public static DBBox GetInstance() 
		{ 
			// This null check is not locked. Two first requests arriving together can each build a
			// DBBox, and the later assignment wins.
			if(dbbox == null) 
				dbbox = new DBBox();
		
			return dbbox;
		}


        /// <summary>
        /// 获取聊天室列表[注意：没有使用]
        /// </summary>
		public string RoomName
		{
			// Always returns an empty string.
			get 
			{
				return "";
			}
		}

        /// <summary>
        /// 获取聊天室信息
        /// </summary>
        /// <param name="id">聊天室id</param>
        /// <returns></returns>
		public ChatRoom GetAChatRoom(int id)
		{
			// Only ID is filled before the lookup. The object returned by DB_GetAChatRoom replaces
			// this one.
			ChatRoom aChatRoom = new ChatRoom();
			aChatRoom.ID = id;
			
			aChatRoom = DB_GetAChatRoom(aChatRoom);
			return aChatRoom;
		}

        /// <summary>
        /// 获取聊天室用户信息
        /// </summary>
        /// <param name="id">聊天用户的id</param>
        /// <returns></returns>
		public ChatUser GetAChatUser(int id)
		{
			// Only ID is set here. No database lookup is made, so every other field keeps its
			// default.
			ChatUser aChatUser = new ChatUser();
			aChatUser.ID = id;

            return aChatUser;
		}

        /// <summary>
        /// 添加一条会话到指定聊天室
        /// </summary>
        /// <param name="aMessage">一条消息内容</param>
        /// <returns>成功或失败</returns>
		public bool AddMessage(ChatMessage aMessage)
		{
			return DB_AddMessage(aMessage);
		}

        /// <summary>
        /// 添加聊天室()
        /// </summary>
        /// <param name="aChatRoom">聊天室信息</param>
        /// <returns>成功或失败</returns>
		public bool AddAChatRoom(ChatRoom aChatRoom)
		{
			return DB_AddAChatRoom(aChatRoom);
		}

        /// <summary>
        /// 增加聊天室UI风格
        /// </summary>
        /// <param name="aChatRoomStyle">聊天室UI风格</param>
        /// <returns>成功或失败</returns>
        public bool AddAChatRoomStyle(ChatRoomStyle aChatRoomStyle)
        {
            return DB_AddAChatRoomStyle(aChatRoomStyle);
        }

        /// <summary>
        /// 聊天室信息更新
        /// </summary>
        /// <param name="aChatRoom"> 聊天室信息</param>
        /// <returns>成功或失败</returns>
		public bool UpdAChatRoom(ChatRoom aChatRoom)
		{
			return DB_UpdAChatRoom(aChatRoom);
		}

        /// <summary>
        /// 删除聊天室
        /// </summary>
        /// <param name="aChatRoom"></param>
        /// <returns>成功或失败</returns>
		public bool DelAChatRoom(ChatRoom aChatRoom)
		{
            return DB_DelAChatRoom(aChatRoom);
        }

        /// <summary>
        /// 删除与某个聊天室相关的所有人
        /// </summary>
        /// <param name="Rid"></param>
        /// <returns></returns>
        public bool DelMoreChatUser(int Rid)
        {
            return DB_DelMoreChatUser(Rid);
        }

        /// <summary>
        /// 增加聊天用户
        /// </summary>
        /// <param name="aChatUser">聊天用户对象</param>
        /// <returns>成功或失败</returns>
        public bool AddALimitChatUser(ChatUser aChatUser)
        {
            return DB_AddALimitChatUser(aChatUser);
        }

        /// <summary>
        /// 删除一条聊天内容
        /// </summary>
        /// <param name="Mid"></param>
        /// <returns></returns>
        public bool DelAMessage(long Mid)
        {
            return DB_DelAMessage(Mid);
        }

        /// <summary>
        /// 用户登陆聊天室(添加用户到指定的聊天室中)
        /// </summary>
        /// <param name="aChatUser">聊天用户信息</param>
        /// <returns>聊天室信息</returns>
		public ChatRoom LogInMeeting(ChatUser aChatUser)
		{
            // Joining a room returns the room's state, not the user's, so callers get the updated
            // room data back.
            return DB_LogInMeeting(aChatUser);
		}

        /// <summary>
        /// 退出聊天室(关闭聊天室窗口/更改聊天室状态)
        /// </summary>
        /// <param name="aChatUser"></param>
        /// <returns></returns>
		public ChatRoom LogOutMeeting(ChatUser aChatUser)
		{
            return DB_LogOutMeeting(aChatUser);
		}

        /// <summary>
        /// 退出聊天室(请求有超时时/更改聊天室状态)
        /// </summary>
        /// <param name="aChatUser"></param>
        /// <returns></returns>
		public ChatRoom TimeOutMeeting(ChatUser aChatUser)
		{
			// Called when a user's requests time out rather than on an explicit exit. Both paths
			// return the room's state afterwards.
			return DB_TimeOutMeeting(aChatUser);
		}

        /// <summary>
        /// 获取指定聊天室中的在线人数
        /// </summary>
        /// <param name="aChatRoom">聊天室对象</param>
        /// <returns>聊天室中人数</returns>
		public int GetRoomOnline(ChatRoom aChatRoom)
		{
            return DB_GetRoomOnline(aChatRoom);
		}

        /// <summary>
        /// 获取聊天室列表
        /// </summary>
        public string strRoomList
		{
			get
			{
                return DB_GetRoomList();
            }
		}

        /// <summary>
        /// 获取当前聊天室的用户列表
        /// </summary>
        /// <param name="Rid"></param>
        /// <param name="Cuid"></param>
        /// <returns></returns>
        public string strMemberList(int Rid, int Cuid)
        {
            return DB_GetMemberList(Rid, Cuid);
        }

        /// <summary>
        /// 获取所有用户列表
        /// </summary>
        /// <param name="Rid"></param>
        /// <returns></returns>
        public ICollection dvMemberList(int Rid)
        {
            // Returns the members of room Rid as an ICollection for data binding. strMemberList
            // returns the same data as a ready-made string.
            return DB_GetMoreMember(Rid);
        }

        /// <summary>
        /// 获取登录消息
        /// </summary>
        /// <param name="Rid"></param>
        /// <param name="Mid"></param>
        /// <returns></returns>
        public string strLoginMessage(int Rid, int Mid)
        {
            return DB_GetLoginMessage(Rid, Mid);
        }
		
        /// <summary>
        /// 获取上一条聊天记录
        /// </summary>
        /// <param name="Rid"></param>
        /// <returns></returns>
		public int intLastMsgId(int Rid)
		{
			// The last message id lets a client ask strLastMessage only for what is new since that
			// id.
			return DB_GetLastMessageId(Rid);
		}

        /// <summary>
        /// 获取刷新内容
        /// </summary>
        /// <param name="id"></param>
        /// <param name="cuid"></param>
        /// <returns></returns>
		public string strLastMessage(int id, int cuid)
		{
			// id and cuid are passed straight through. cuid scopes the refreshed content to the
			// current chat user.
			return DB_GetLastMessage(id, cuid);
		}

        /// <summary>
        /// 获取所有消息
        /// </summary>
        /// <param name="Rid"></param>
        /// <returns></returns>
        public ICollection GetAllMessage(int Rid)
        {
            return DB_GetAllMessage(Rid);
        }

        
        /// <summary>
        ///获取会议列表
        /// </summary>
        /// <returns></returns>
        public DataView dvRoomList
        {
            get
            {
                // A property that queries the database on every read, so cache the result rather
                // than reading it repeatedly.
                return (DataView)DB_GetMoreRoom();
            }
        }


        /// <summary>
        /// 获取会议风格列表
        /// </summary>
        /// <returns></returns>
        public DataView dvRoomStyleList(int Rid)
        {
            return (DataView)DB_GetMoreRoomStyle(Rid);
        }

        /// <summary>
        /// 获取会议的风格
        /// </summary>
        /// <param name="UIStyleId"></param>
        /// <returns></returns>
        public ChatRoomStyle GetARoomStyle(int UIStyleId)
        {
            return DB_GetAChatRoomStyle(UIStyleId);
        }
		#endregion
    }
}
