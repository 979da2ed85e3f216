using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;

namespace GARRAVEX.MisTable
{
    /// <summary>
    /// 紧急程度（Emergency 表）
    /// </summary>
    public class Emergency : UserConn.UserConn
    {
        public Emergency()
        {
        }

        /// <summary>
        /// 读取紧急程度表（列 Emergency）
        /// </summary>
        public DataTable Emy_Get()
        {
            Cls_GetEmergency getEmergency = new Cls_GetEmergency();
            SqlConnection conn = GetSqlDBconn();
            DataTable dt = getEmergency.GetEmergency(ref conn);
            conn.Close();
            conn = null;
            return dt;
        }
    }
}
