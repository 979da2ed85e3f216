/*
 * Declares the contract a chat engine must supply. It holds no code, so every behavior and any
 * state shared between members comes from the implementing class.
 */
using System.Data.SqlTypes;
using System.Collections.Specialized;

namespace Chat.ChatNew.ChatEngine
{
	/// <summary>
	/// Summary description for ChatEngine.
	/// </summary>
    public interface IChatEngine
    {
        string UserList { get; }

        /// <summary>
        /// Here the room is an int, while RoomPensonChatCount takes room, target and sender as
        /// strings, so callers convert between the two forms.
        /// </summary>
        int RoomUsersCount(int room);

        string[] Users { get; }

        void AddAoCount(string sender);

        string BufferText { get; }

        string PersonBufferText { get; }

        /// <summary>
        /// roomChat, recordNum and lastRecord can all be written, so any caller can replace the
        /// state behind them.
        /// </summary>
        StringCollection roomChat { get; set; }

        int recordNum { get; set; }

        string lastRecord { get; set; }

        int room { get; set; }

        int muid { get; set; }

        int target { get; set; }

        int sender { get; set; }

        /// <summary>
        /// ExitRoom takes the room as an int and the guid as a string, the same types AddUser uses.
        /// </summary>
        void ExitRoom(int mid, string guid);

        string MsgMusic(string muid);

        string MsgMusic2(string muid);

        string MsgBox(string mid, string muid, string type);

        bool GuidExists(string guid);

        bool UserExists(string user);

        bool PingExists(string guid);

        int RoomChatCount { get; }

        int RoomPensonChatCount(string room, string target, string sender);

        void AddUser(string guid, string user, int room);

        void Ping(string user);

        void AddText(string guid, string text, int room, string datetime);

        /// <summary>
        /// mid is a string here, while muid is exposed as an int property.
        /// </summary>
        void AddPersonText(string mid, string target, string sender, string text, string datetime);

        void SetChatMsg(string mid, string target, string sender, string type); //发送聊天信息声明

        void RemoveChatMsg(string mid, string target, string sender, string type); //同意或拒绝交谈

        bool ChatPersonExists(string mid, string target, string sender, string type);//对方是否已发送聊天信息声明

        void LoginChatPerson(string mid, string target, string sender, string senderCN, string action); //登录聊天室

        void RefuseChatPerson(string mid, string target, string sender, string senderCN); //拒绝交谈

        void ExitChatPerson(string mid, string target, string sender, string type); //退出聊天室

    }
}
