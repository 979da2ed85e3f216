using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace Chat.ChatCls
{
    // 委托声明
    public delegate void AlarmEventHandler(object sender, AlarmEventArgs e);

    /// <summary>
    /// 创建数据盒子接口
    /// </summary>
    public interface IDBBox : IDisposable
    {
        #region 方法体声明

        /// <summary>
        /// 用户登录聊天会议室
        /// </summary>
        /// <param name="aChatUser">聊天用户</param>
        /// <returns>会议室</returns>
        ChatRoom LogInMeeting(ChatUser aChatUser);

        /// <summary>
        /// 获取所有聊天文字信息
        /// </summary>
        /// <param name="Rid">会议室</param>
        /// <returns>聊天文字信息</returns>
        System.Collections.ICollection GetAllMessage(int Rid);

        #endregion

    }

    /// <summary>
    /// 数据盒子数据库操作接口
    /// </summary>
    public interface IDbBoxOperate : IDisposable
    {
        /// <summary>
        /// 用户登录聊天会议室
        /// </summary>
        /// <param name="aChatUser">聊天用户</param>
        /// <returns>会议室</returns>
        ChatRoom DB_LogInMeeting(ChatUser aChatUser);

        /// <summary>
        /// 获取在线用户
        /// </summary>
        DataTable DB_GetOnlineUsersCollection();

        /// <summary>
        /// 插入会议信息
        /// </summary>
        DataTable DB_InsertMeetingMsg();

        /// <summary>
        /// 删除会议信息
        /// </summary>
        DataTable DB_DeleteMeetingMsg();
    }
}
