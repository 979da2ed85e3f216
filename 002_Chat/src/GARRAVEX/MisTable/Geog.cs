/*
 * Reads, deletes and updates region records through library request objects. Each call takes a
 * connection from the base class and closes it afterwards. Delete and update also send the current
 * user's ID and password. Lookup by ID loads all regions and filters them in memory instead of
 * passing the ID to the query.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Linq;

using System.Data.SqlClient;

using GARRAVEX.UserConn;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_U;

/// <summary>
/// 地理信息处理
/// </summary>
namespace GARRAVEX.MisTable
{
    /// <summary>
    /// Geog 的摘要说明
    /// </summary>
    public class Geog : UserConn.UserConn
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        public Geog()
            : base()
        { }

        /// <summary>
        /// 返回所有区域
        /// </summary>
        /// <returns>DataTable</returns>
        public DataTable Geog_Get()
        {

            Cls_GetGeog GetGeog = new Cls_GetGeog();
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            DataTable dt = GetGeog.GetGeog(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            SqlDB_Conn = null;
            return dt;
        }
        /// <summary>
        /// 返回所有区域
        /// </summary>
        /// <param name="GeogID">区域ID</param>
        /// <returns>DataTable</returns>
        public DataTable Geog_Get(string GeogID)
        {
            DataTable dt = new DataTable();
            DataTable dtGeog = Geog_Get();
            // Clone copies only the schema, so the result starts empty but has the same columns as
            // the full list.
            dt = dtGeog.Clone();

            // Doubling single quotes keeps the ID inside the filter's string literal, so A'1
            // becomes A''1. A null ID concatenates as an empty literal, giving GeogID=''.
            string safeGeogID = GeogID == null ? null : GeogID.Replace("'", "''");
            DataRow[] drs = dtGeog.Select("GeogID='" + safeGeogID + "'");
            for (int i = 0; i < drs.Length; i++)
            {
                // Rows are added by value from ItemArray, because a row that belongs to one table
                // cannot be added to another.
                dt.Rows.Add(drs[i].ItemArray);
            }
            // AcceptChanges marks the copied rows as unchanged, so they do not show up as pending
            // inserts.
            dt.AcceptChanges();



            return dt;
        }
        /// <summary>
        /// 删除区域
        /// </summary>
        /// <param name="GeogID">区域编号</param>

        public void Geog_Del(string GeogID)
        {
            Cls_ClearGeog ClearGeog = new Cls_ClearGeog();
            ClearGeog.GeogID = GeogID;
            ClearGeog.OperationUid = this.UserUID;
            ClearGeog.Password = this.UserPsw;

            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            ClearGeog.ClearGeog(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            SqlDB_Conn = null;
        }
        /// <summary>
        /// 修改区域
        /// </summary>
        /// <param name="Geog">区域名称</param>
        /// <param name="Zone">区域编码</param>
        /// <param name="Des">备注</param>
        public void Geog_UpD(string Geog, string Zone, string Des)
        {
            Cls_UpdateGeog UpGeog = new Cls_UpdateGeog();
            UpGeog.Geog = Geog;
            UpGeog.Zone = Zone;
            UpGeog.Description = Des;
            UpGeog.OperationUid = this.UserUID;
            UpGeog.Password = this.UserPsw;

            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            UpGeog.UpdateGeog(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            SqlDB_Conn = null;
        }
    }
}
