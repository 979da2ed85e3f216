/*
 * Loads one user's stored fields through Cls_GetUsers into a Cls_UpdateUser, lets the caller
 * change them through UpdateUser, and writes them back in Update. Both steps open a connection
 * from the UserConn base, pass the base's UserUID and UserPsw as the operating credentials, and
 * close the connection afterwards.
 */
using System;

namespace GARRAVEX.UserConn
{
    /// <summary>
    /// 用户更新业务组件类
    /// </summary>
    public class UpDateUser : UserConn
    {
        #region 构造、参数、控制函数
        ZaltaTro.ClTo_U.Cls_UpdateUser UUser = new ZaltaTro.ClTo_U.Cls_UpdateUser();
        /// <summary>
        /// 构造函数，实例化的时候获取对应的UID的具体数据，包括除了密码以外的属性
        /// </summary>
        /// <param name="UID">用户的UID</param>
        public UpDateUser(int UID)
        {
            ZaltaTro.ClTo_G.Cls_GetUsers GUsers = new ZaltaTro.ClTo_G.Cls_GetUsers();
            GUsers.Mode = UID;//全字段查询
            GUsers.Name = "";
            GUsers.OperationUid = UserUID;
            GUsers.Password = UserPsw;
            System.Data.SqlClient.SqlConnection MySqlConn = GetSqlDBconn();
            // Fields are read from the first row, so the query must return at least one row for
            // this UID.
            System.Data.DataTable Dt = GUsers.GetUsers(ref MySqlConn);
            MySqlConn.Close(); MySqlConn = null;
            UUser.Address = Dt.Rows[0]["Address"].ToString();
            UUser.CName = Dt.Rows[0]["CName"].ToString();
            UUser.Description = Dt.Rows[0]["Description"].ToString();
            UUser.Email = Dt.Rows[0]["Email"].ToString();
            UUser.MailBox = Dt.Rows[0]["MailBox"].ToString();
            UUser.Name = Dt.Rows[0]["Name"].ToString();
            // RightID is converted only when it is non-empty; otherwise Pw keeps its default.
            if (Dt.Rows[0]["RightID"].ToString() != "") UUser.Pw = Convert.ToInt16(Dt.Rows[0]["RightID"].ToString());
            UUser.Tel = Dt.Rows[0]["Tel"].ToString();
            UUser.Uid = UID;
            // The stored password is not loaded; UserPassword holds this mask unless the caller
            // replaces it before calling Update.
            UUser.UserPassword = "**********";
            UUser.Zip = Dt.Rows[0]["Zip"].ToString();
            Dt = null;
        }
        /// <summary>
        /// 得到想要更改的用户属性集合
        /// </summary>
        public ZaltaTro.ClTo_U.Cls_UpdateUser UpdateUser
        {
            get { return UUser; }
            set { UUser = value; }
        }    
        #endregion
        #region 方法函数
        /// <summary>
        /// 执行实例中的属性更改处理
        /// </summary>
        public void Update()
        {
            // Sends the current UUser values, including any edits made through UpdateUser, with
            // the operator credentials set just before the call.
            System.Data.SqlClient.SqlConnection MySqlConn = GetSqlDBconn();
            UUser.OperationUid = UserUID;
            UUser.Password = UserPsw;
            UUser.UpdateUser(ref MySqlConn);
            MySqlConn.Close(); MySqlConn = null;
        }
        #endregion
    }
}
