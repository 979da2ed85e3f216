using System.Data.SqlClient;
using ZaltaTro;
using Chat.ChatNew;

namespace Chat.ChatNew
{
	/// <summary>
	/// RoomStyleOperate 的摘要说明。
	/// </summary>
	public class RoomStyleOperate : ChatRoomStyle
	{
		#region 会议风格的类
		/// <summary>
		/// 增加会议风格
		/// </summary>
		/// <param name="style">会议风格</param>
		/// <returns>成功或失败</returns>
		public bool RoomStyleAdd(MRoomStyleInfo style)
		{
            // Each method only forwards to the base class's database call and returns its success
            // flag.
            return db_RoomStyleAdd(style);
		}

		/// <summary>
		/// 修改会议风格
		/// </summary>
		/// <param name="style">会议风格</param>
		/// <returns>成功或失败</returns>
		public bool RoomStyleUpdate(MRoomStyleInfo style)
		{
            return db_RoomStyleUpdate(style);
		}

        /// <summary>
        /// 获取会议的风格
        /// </summary>
        /// <param name="style">会议风格</param>
        /// <returns>成功或失败</returns>
        public bool GetRoomStyle(MRoomStyleInfo style)
        {
            // Returns a success flag. The style data comes back through the object that was passed
            // in.
            return db_RoomStyleGet(style);
        }

        /// <summary>
        /// 删除会议风格
        /// </summary>
        /// <param name="style">会议风格</param>
        /// <returns>成功或失败</returns>
        public bool RoomStyleDel(MRoomStyleInfo style)
        {
            return db_RoomStyleDel(style);
        }

		#endregion
	}
}
