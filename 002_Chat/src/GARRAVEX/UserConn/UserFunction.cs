/*
 * Looks up users by name or UID on top of UserConn. The name-based methods run Cls_GetUsers, or
 * Cls_GetUID on the deletion path, with the current user's UID and password. They read only the
 * first returned row and give 0 or an empty string when there is none. Each method opens and
 * closes its own connection.
 */
using System;
using System.Web;
using System.Data;
using System.Data.SqlClient;
using GARRAVEX.UserConn;
using ZaltaTro;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClToMod;
using GARRAVEX.Upload;
using System.Xml.XPath;
using System.Xml.Xsl;
using Chat.ChatNew;

namespace GARRAVEX.UserConn
{
    public class UserFunction : UserConn
    {
        /// <summary>
		/// 用户名转换为UID
		/// </summary>
        public int CTo_UID(string UserName)
        {
            Cls_GetUsers GUsers = new Cls_GetUsers();
            GUsers.OperationUid = this.UserUID;
            GUsers.Password = this.UserPsw;
            GUsers.Name = UserName;

            SqlConnection conn = GetSqlDBconn();
            DataTable temp = GUsers.GetUsers(ref conn);
            conn.Close();
            conn = null;

            // Further matching rows are ignored, and 0 means no user matched.
            if (temp.Rows.Count > 0)
                return Convert.ToInt32(temp.Rows[0]["UID"]);

            return 0;
        }

        /// <summary>
        /// 删除用户时用户名转换为UID
        /// </summary>
        public int CTo_UID_DeleUser(string UserName)
        {
            // A separate query class for the deletion path, with the same first-row-or-0 rule.
            Cls_GetUID GID = new Cls_GetUID();
            GID.OperationUid = this.UserUID;
            GID.Password = this.UserPsw;
            GID.UserName = UserName;

            SqlConnection conn = GetSqlDBconn();
            DataTable temp = GID.GetUID(ref conn);
            conn.Close();
            conn = null;

            if (temp.Rows.Count > 0)
                return Convert.ToInt32(temp.Rows[0]["UID"]);

            return 0;
        }

        /// <summary>
        /// 获取用户部门名称
        /// </summary>
        public string GetBM(string UserName)
        {
            Cls_GetUsers GUsers = new Cls_GetUsers();
            GUsers.OperationUid = this.UserUID;
            GUsers.Password = this.UserPsw;
            GUsers.Name = UserName;

            SqlConnection conn = GetSqlDBconn();
            DataTable temp = GUsers.GetUsers(ref conn);
            conn.Close();
            conn = null;

            // ToString turns a DBNull department into an empty string.
            if (temp.Rows.Count > 0)
                return temp.Rows[0]["SZBM"].ToString();

            return "";
        }

        /// <summary>
		/// 根据用户名获取英文名
		/// </summary>
        public string CTo_EName(string UserName)
        {
            Cls_GetUsers GUsers = new Cls_GetUsers();
            GUsers.OperationUid = this.UserUID;
            GUsers.Password = this.UserPsw;
            GUsers.Name = UserName;

            SqlConnection conn = GetSqlDBconn();
            DataTable temp = GUsers.GetUsers(ref conn);
            conn.Close();
            conn = null;

            // Returns the Name column. The cast needs a non-null string there.
            if (temp.Rows.Count > 0)
                return (string)temp.Rows[0]["Name"];

            return "";
        }

        /// <summary>
        /// 根据UID获取该用户的中文姓名
        /// </summary>
        public string CTo_CName(int UID)
        {
            Cls_GetUserName GNUID = new Cls_GetUserName();
            // OperationUid is set to the looked-up UID, not the current user, and no password is
            // set.
            GNUID.OperationUid = UID;

            SqlConnection conn = GetSqlDBconn();
            GNUID.GetUserName(ref conn);
            conn.Close();
            conn = null;

            // Keeps the text after the first backslash, so "A\B" gives "B". With no backslash,
            // IndexOf is -1, the start is 0 and the length is the full length, so the whole name
            // comes back.
            return GNUID.UserCName.Substring(GNUID.UserCName.IndexOf("\\") + 1, GNUID.UserCName.Length - GNUID.UserCName.IndexOf("\\") - 1);
        }
    }
}
