/*
 * Session-backed identity and connection helper for the signed-in user. Its properties read and
 * write HttpContext.Current.Session, so state lives in the session rather than the object, and
 * every instance, including CatalogBase subclasses, sees the same values. GetSqlDBconn builds
 * connections from the session's server, database and role credentials. Get_UID, Get_CName,
 * GetUser and IsAdmin each run a request on such a connection and close it. ReSet switches the
 * session to another server and database and refreshes the UID, the name and the admin flag, in
 * that order.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Web;

using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_E;
using static ZaltaTro.ClTo_M;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_I;
using static ZaltaTro.ClTo_D;
using static ZaltaTro.ClTo_H;
using static ZaltaTro.ClTo_R;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_O;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_U;

namespace GARRAVEX.UserConn
{
    public class UserConn
    {
        public UserConn()
        {
        }
        /// <summary>
        /// USERName:用户登陆名
        /// </summary>
        public string UserName
        {
            // The string properties call ToString on the session value, so reading one whose key
            // was never set throws NullReferenceException. UserUID uses Convert instead and reads
            // 0 for a missing key.
            get { return HttpContext.Current.Session["cur_Name"].ToString(); }
            set { HttpContext.Current.Session["cur_Name"] = value; }
        }
        /// <summary>
        /// UserPsw:用户口令
        /// </summary>
        public string UserPsw
        {
            get { return HttpContext.Current.Session["m_sPwd"].ToString(); }
            set { HttpContext.Current.Session["m_sPwd"] = value; }
        }

        public int UserUID
        {
            get { return Convert.ToInt32(HttpContext.Current.Session["m_iUId"]); }
            set { HttpContext.Current.Session["m_iUId"] = value; }
        }

        public string UserCName
        {
            get { return HttpContext.Current.Session["cur_CName"].ToString(); }
            set { HttpContext.Current.Session["cur_CName"] = value; }
        }

        public string SerSVName
        {
            get { return HttpContext.Current.Session["c_SV"].ToString(); }
            set { HttpContext.Current.Session["c_SV"] = value; }
        }

        public string SerDBName
        {
            get { return HttpContext.Current.Session["c_DB"].ToString(); }
            set { HttpContext.Current.Session["c_DB"] = value; }
        }

        public string SerRoleName
        {
            get { return HttpContext.Current.Session["Role_usr"].ToString(); }
            set { HttpContext.Current.Session["Role_usr"] = value; }
        }

        public string SerRolePsw
        {
            get { return HttpContext.Current.Session["Role_pwd"].ToString(); }
            set { HttpContext.Current.Session["Role_pwd"] = value; }
        }

        public string curSV
        {
            get { return HttpContext.Current.Session["cur_SV"].ToString(); }
            set { HttpContext.Current.Session["cur_SV"] = value; }
        }
        public string curDB
        {
            get { return HttpContext.Current.Session["cur_DB"].ToString(); }
            set { HttpContext.Current.Session["cur_DB"] = value; }
        }

        /// <summary>
        /// Connects to the session's server and database using the role login and password from
        /// session, not the user's own credentials.
        /// </summary>
        public SqlConnection GetSqlDBconn()
        {
            ZaltaTro.ClTo_C.Cls_ConnectDb myclass = new Cls_ConnectDb();

            myclass.ServerName = SerSVName;
            myclass.DatabaseName = SerDBName;
            myclass.User_uid = SerRoleName;
            myclass.User_Pwd = SerRolePsw;

            return myclass.Connect(null);
        }
        /// <summary>
        /// Only the server and database change here; the role credentials still come from session.
        /// </summary>
        public SqlConnection GetSqlDBconn(string Sv, string Db)
        {
            ZaltaTro.ClTo_C.Cls_ConnectDb myclass = new Cls_ConnectDb();

            myclass.ServerName = Sv;
            myclass.DatabaseName = Db;
            myclass.User_uid = SerRoleName;
            myclass.User_Pwd = SerRolePsw;
            return myclass.Connect(null);
        }

        /// <summary>
        /// Get_UID()    返回值:用户UID
        ///                  -1  用户不存在
        ///                  -2  用户口令错误
        /// </summary>
        /// <returns></returns>
        public int Get_UID()
        {
            // Looks up the session user by name on the session's database and returns the UID, or
            // one of the negative codes above.
            ZaltaTro.ClTo_I.Cls_IsUserName myclass = new ZaltaTro.ClTo_I.Cls_IsUserName();
            myclass.UserName = UserName;
            // The session password is sent with a fixed suffix appended; Check_UID sends its
            // password without it.
            myclass.Password = UserPsw + ",###LOGIN";
            SqlConnection dbcon = GetSqlDBconn();
            int UID = myclass.IsUserName(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return UID;
        }
        public int Get_UID(ref SqlConnection TempConn)
        {
            ZaltaTro.ClTo_I.Cls_IsUserName myclass = new ZaltaTro.ClTo_I.Cls_IsUserName();
            myclass.UserName = UserName;
            myclass.Password = UserPsw + ",###LOGIN";
            // Runs on the caller's connection, then closes it and sets the caller's variable to
            // null through ref, so the caller cannot reuse it.
            int UID = myclass.IsUserName(ref TempConn);
            TempConn.Close();
            TempConn = null;
            return UID;
        }
        public int Get_UID(string Sv, string Db)
        {
            // The comparison ignores case by upper-casing both sides, so server 'sv1' matches
            // 'SV1'. On a match, the session UserUID is returned without a query.
            if (Sv.ToUpper() == SerSVName.ToUpper() && Db.ToUpper() == SerDBName.ToUpper())
            {
                return UserUID;
            }
            ZaltaTro.ClTo_I.Cls_IsUserName myclass = new ZaltaTro.ClTo_I.Cls_IsUserName();
            myclass.UserName = UserName;
            myclass.Password = UserPsw + ",###LOGIN";
            SqlConnection dbcon = GetSqlDBconn(Sv, Db);
            int UID = myclass.IsUserName(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return UID;
        }

        /// <summary>
        /// Checks the given name and password rather than the session user, and returns whatever
        /// IsUserName reports.
        /// </summary>
        public int Check_UID(string UName, string Psw)
        {
            ZaltaTro.ClTo_I.Cls_IsUserName myclass = new ZaltaTro.ClTo_I.Cls_IsUserName();
            myclass.UserName = UName;
            myclass.Password = Psw;
            SqlConnection dbcon = GetSqlDBconn();
            int UID = myclass.IsUserName(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return UID;
        }
        /// <summary>
        /// GetUser(0):返回当前数据库所有用户
        ///         1:返回所有管理员角色成员
        ///         2:返回所有窗口管理员
        /// </summary>
        /// <param name="Uid"></param>
        /// <returns></returns>
        public DataTable GetUser(int Uid)
        {
            ZaltaTro.ClTo_G.Cls_GetUsers myclass = new Cls_GetUsers();
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            // Uid is passed as Mode, the selector described above, not as a user id; Name is sent
            // empty.
            myclass.Mode = Uid;
            myclass.Name = "";
            SqlConnection dbcon = GetSqlDBconn();
            DataTable dt = myclass.GetUsers(ref dbcon);
            dbcon.Close();
            return dt;
        }

        /// <summary>
        /// GetCName()   返回值：成功 返回用户的用户中文名
        /// </summary>
        /// <returns></returns>
        public string Get_CName()
        {
            ZaltaTro.ClTo_G.Cls_GetUserName myclass = new ZaltaTro.ClTo_G.Cls_GetUserName();
            myclass.OperationUid = UserUID;
            SqlConnection dbcon = GetSqlDBconn();
            myclass.GetUserName(ref dbcon);
            dbcon.Close();
            dbcon = null;
            string str = string.Empty;
            // Keeps only the text after the last backslash, so 'ab\cd' gives 'cd'. A name without
            // a backslash is returned whole.
            if (myclass.UserCName.LastIndexOf("\\") != -1)
            {
                str = myclass.UserCName.Substring(myclass.UserCName.LastIndexOf("\\") + 1);
            }
            else
            {
                str = myclass.UserCName;
            }
            return str;
        }
        /// <summary>
        /// IsAdmin()    返回值:是否系统管理员
        /// </summary>
        /// <returns></returns>
        public bool IsAdmin()
        {
            // The result is cached in session under "IsAdmin" after the first check. Only a reply
            // of 1 counts as admin. ReSet clears this cached value and queries again.
            if (HttpContext.Current.Session["IsAdmin"] != null)
            {
                return Convert.ToBoolean(HttpContext.Current.Session["IsAdmin"]);
            }
            ZaltaTro.ClTo_I.Cls_IsSysAdmin myclass = new ZaltaTro.ClTo_I.Cls_IsSysAdmin();
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            SqlConnection dbcon = GetSqlDBconn();
            int IsSys = myclass.IsSysAdmin(ref dbcon);
            dbcon.Close();
            dbcon = null;
            // Any result other than 1, including negative codes, is cached and returned as false.
            if (IsSys == 1)
            {
                HttpContext.Current.Session["IsAdmin"] = true;
                return true;
            }
            else
            {
                HttpContext.Current.Session["IsAdmin"] = false;
                return false;
            }
        }

        public void ReSet(string SV, string DB)
        {
            SerSVName = SV;
            SerDBName = DB;
            // UserUID is set before Get_CName runs, because Get_CName sends it as OperationUid to
            // the new database.
            UserUID = Get_UID();
            UserCName = Get_CName();
            // IsAdmin returns the cached session flag, so "IsAdmin" is cleared first to
            // refresh admin status for the new database.
            HttpContext.Current.Session.Remove("IsAdmin");
            IsAdmin();
        }

    }
}
