using System;
using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;

namespace GARRAVEX.MisTable
{
    /// <summary>
    /// 保管期限（BGQX 表）
    /// </summary>
    public class BGQX : UserConn.UserConn
    {
        public BGQX()
        {
        }

        /// <summary>
        /// 读取保管期限表（列 ID、BGQX）
        /// </summary>
        public DataTable BGXQ_Get()
        {
            Cls_GetBGQX getBGQX = new Cls_GetBGQX();
            SqlConnection conn = GetSqlDBconn();
            DataTable dt = getBGQX.GetBGQX(ref conn);
            conn.Close();
            conn = null;
            return dt;
        }

        /// <summary>
        /// 根据保管期限名称取其ID，没有该名称时为0
        /// </summary>
        /// <param name="BGQXName">保管期限名称</param>
        public int Get_BGQXID(string BGQXName)
        {
            int ID = 0;
            DataTable dt = BGXQ_Get();
            DataRow[] rows = dt.Select("BGQX='" + (BGQXName ?? string.Empty).Replace("'", "''") + "'");
            if (rows.Length > 0)
            {
                ID = Convert.ToInt32(rows[0]["ID"]);
            }
            return ID;
        }
    }
}
