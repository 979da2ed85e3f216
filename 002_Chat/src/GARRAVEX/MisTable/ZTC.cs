/*
 * Gets, deletes and updates ZTC records. Each method builds a library request object, fills its
 * fields and runs it on a connection from the base class, closing that connection after the call.
 * Unlike the region lookup, the ID goes to the library object, so the filtering happens in the
 * query. Delete and update carry the current user's ID and password; get sends no credentials.
 */
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using System.Data.SqlClient;

using GARRAVEX.UserConn;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_U;

/// <summary>
/// 装配车间类
/// </summary>
namespace GARRAVEX.MisTable
{
    /// <summary>
    /// ZTC 的摘要说明
    /// </summary>
    public class ZTC : UserConn.UserConn
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        public ZTC()
            : base()
        {}
        /// <summary>
        /// 获取装配车间信息
        /// </summary>
        /// <param name="ZTCID">装配车间编号</param>
        public DataTable ZTC_Get(string ZTCID)
        {

            Cls_GetZTC GetZTC = new Cls_GetZTC();
            // Only the ID is set on this read; no user ID or password is attached.
            GetZTC.ZTCID = ZTCID;
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            DataTable dt = GetZTC.GetZTC(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            SqlDB_Conn = null;
            return dt;
            
        }
        /// <summary>
        /// 删除装配车间信息
        /// </summary>
        /// <param name="ZTCID">装配车间编号</param>
        public void ZTC_Del(string ZTCID)
        {
            Cls_ClearZTC ClearZTC = new Cls_ClearZTC();
            ClearZTC.OperationUid = this.UserUID;
            ClearZTC.Password = this.UserPsw;

            // Credentials are set before the ID, but no call order is needed, because nothing runs
            // until ClearZTC is called.
            ClearZTC.ZTCID = ZTCID;
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            ClearZTC.ClearZTC(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            SqlDB_Conn = null;
        }

        /// <summary>
        /// 修改装配车间
        /// </summary>
        /// <param name="ZTCID">装配车间编号</param>
        /// <param name="ZTC">装配车间编码</param>
        /// <param name="Gfc">对应区域</param>
        /// <param name="FLH">施工序列号</param>
        /// <param name="Des">备注</param>
        public void ZTC_UpD(string ZTCID,string ZTC,string Gfc,string FLH,string Des)
        {
            Cls_UpdateZTC UpZTC = new Cls_UpdateZTC();
            UpZTC.OperationUid = this.UserUID;
            UpZTC.Password = this.UserPsw;

            // All five arguments are copied onto the update object as given, with Des stored as
            // Description, and ZTCID names the record to change.
            UpZTC.ZTCID = ZTCID;
            UpZTC.ZTC = ZTC;
            UpZTC.Gfc = Gfc;
            UpZTC.FLH = FLH;
            UpZTC.Description = Des;

            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            UpZTC.UpdateZTC(ref SqlDB_Conn);
            // The connection is closed and the local reference dropped once the update call
            // returns.
            SqlDB_Conn.Close();
            SqlDB_Conn = null;
        }
 
    }
}
