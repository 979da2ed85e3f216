/*
 * Reads and maintains Mj table rows (MjID, Name) through Cls_GetMj, Cls_ClearMj and Cls_UpdateMj,
 * using the connection and credentials inherited from UserConn. Every lookup goes through
 * MiJi_Get(), which queries the database afresh and returns the whole table. The result is then
 * filtered in memory, so Get_MJID, Get_MJName and MiJi_Get(int) each cost a full read. Each method
 * opens its own connection and closes it after its call.
 */
using System;
using System.Web;
using System.Data;
using System.Data.SqlClient;
using GARRAVEX.UserConn;
using ZaltaTro;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_U;
using static ZaltaTro.ClToMod;

namespace GARRAVEX.MisTable
{
    /// <summary>
    /// MJ 的摘要说明
    /// </summary>
    public class Mj : GARRAVEX.UserConn.UserConn
    {

        public Mj()
        {
        }

        /// <summary>
        /// 读取MilJti表（密级）
        /// </summary>
        public DataTable MiJi_Get()
        {
            //密级查询不从缓存查询，直接查询数据库
            Cls_GetMj GMj = new Cls_GetMj();
            SqlConnection conn = GetSqlDBconn();
            // The connection is passed by ref to the query class, then closed and dropped right
            // after.
            DataTable temp = GMj.GetMj(ref conn);
            conn.Close();
            conn = null;
            return temp;
        }

        /// <summary>
        /// 根据MjId查询value,即name
        /// </summary>
        /// <param name="ID">MjID号</param>
        public DataTable MiJi_Get(int ID)
        {
            // This empty table is replaced two lines down by a schema clone, so the result keeps
            // the same columns.
            DataTable clone = new DataTable();
            DataTable dt = MiJi_Get();
            clone = dt.Clone();
            // No match leaves the clone empty but with all its columns. Rows are copied through
            // ItemArray because a DataRow can belong to only one table.
            DataRow[] rows = dt.Select("MjID=" + ID.ToString());
            for (int i = 0; i < rows.Length; i++)
            {
                clone.Rows.Add(rows[i].ItemArray);
            }
            // Marks the copied rows Unchanged, so the result looks freshly loaded instead of
            // holding pending Added rows.
            clone.AcceptChanges();
            return clone;
        }

        /// <summary>
        /// 根据密级名字寻找密级ID
        /// </summary>
        /// <param name="MJName">密级名</param>
        public short Get_MJID(string MJName)
        {
            short temp = 0;

            DataTable dt = MiJi_Get();
            // Single quotes are doubled for the filter syntax, so "A'B" becomes Name='A''B'; a
            // null name is searched as empty.
            DataRow[] rows = dt.Select("Name='" + (MJName ?? string.Empty).Replace("'", "''") + "'");
            if (rows.Length > 0)
            {
                // Takes the first match. When nothing matches the result stays 0, so 0 also means
                // not found.
                temp = Convert.ToInt16(rows[0]["MjID"]);
            }
            return temp;
        }

        /// <summary>
        /// 根据密级ID查询密级名字
        /// </summary>
        /// <param name="MJID">密级ID</param>
        public string Get_MJName(short MJID)
        {
            // Fixed fallback text, returned when no row has this MjID.
            string MJName = "没有该密级";
            DataTable dt = MiJi_Get();
            DataRow[] rows = dt.Select("MjID=" + MJID);
            if (rows.Length > 0)
            {
                MJName = (string)rows[0]["Name"];
            }
            return MJName;
        }

        /// <summary>
        /// 删除密级
        /// </summary>
        /// <param name="MjID">密级ID</param>
        public void MiJi_Del(int MjID)
        {
            Cls_ClearMj CMj = new Cls_ClearMj();
            CMj.MjID = MjID;
            // The delete runs with the current user's UID and password from UserConn.
            CMj.OperationUid = this.UserUID;
            CMj.Password = this.UserPsw;

            SqlConnection conn = GetSqlDBconn();
            CMj.ClearMj(ref conn);
            conn.Close();
            conn = null;


        }

        /// <summary>
        /// 修改密级名称和描述
        /// </summary>
        public void MiJi_UpD(int MjID, string Name, string Des)
        {
            Cls_UpdateMj UMod = new Cls_UpdateMj();
            UMod.MjID = MjID;
            UMod.Name = Name;
            UMod.Description = Des;
            // The update carries the same current-user credentials as MiJi_Del.
            UMod.OperationUid = this.UserUID;
            UMod.Password = this.UserPsw;

            SqlConnection conn = GetSqlDBconn();
            UMod.UpdateMj(ref conn);
            conn.Close();
            conn = null;
        }

    }
}
