/*
 * Searches process forms by category, state flags, name and date range under the current user's
 * credentials. The four booleans are packed into two short codes. The codes and the other
 * arguments go onto a library find object, and the query runs on a connection from the base class.
 * That connection is closed before the table is returned.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using System.Data.SqlClient;

using GARRAVEX.UserConn;
using static ZaltaTro.ClTo_F;


namespace GARRAVEX.Catalog
{
    /// <summary>
    /// 此部分为搜索子类
    /// </summary>
    public class Search_processStates:CatalogBase
    {
        /// <summary>
        /// 构造函数
        /// </summary>
        public Search_processStates()
            : base()
        { }
        /// <summary>
        /// 按时间与相关状态搜索流程单
        /// </summary>
        /// <param name="CID">类型</param>
        /// <param name="Jyed">是否经已归档</param>
        /// <param name="Jying">是否正在工作的</param>
        /// <param name="CateGory">是否经已归档</param>
        /// <param name="Entry">是否正在工作的</param>
        /// <param name="Pzed">当前是否被锁</param>
        /// <param name="Pzing">当前是否已被关闭</param>
        /// <param name="CName">搜索字段</param>
        /// <param name="StartDate">开如</param>
        /// <param name="EndDate">结束</param>
        public DataTable ProcessStates(long CID, bool Jyed, bool Jying, bool CateGory, bool Entry, short Pzed, short Pzing
                                , string CName, DateTime StartDate, DateTime EndDate)
        {
            // Each code keeps its first flag in the units digit and its second in the tens digit:
            // Jyed pairs with CateGory, Jying with Entry. Example: Jyed and CateGory both true
            // give 11, CateGory alone gives 10, and neither gives 0.
            short iJyed = 0;
            short iJying = 0;
            if (Jyed)
            {
                iJyed = 1;
            }
            if (CateGory)
            {
                iJyed = (short)(iJyed + 10);
            }
            if (Jying)
            {
                iJying = 1;
            };
            if (Entry)
            {
                iJying = (short)(iJying + 10);
            }
            Cls_FindCL thefindcl = new Cls_FindCL();
            thefindcl.Jyed = iJyed;
            thefindcl.Jying = iJying;
            thefindcl.Pzed = Pzed;
            thefindcl.Pzing = Pzing;

            thefindcl.CID = CID;
            thefindcl.CName = CName;
            thefindcl.StartDate = StartDate;
            thefindcl.EndDate = EndDate;
            // The current user's ID and password travel with the search request.
            thefindcl.OperationUid = this.UserUID;
            thefindcl.Password = this.UserPsw;
            thefindcl.XML = -888; //生成整体XML序列化传输数据

            SqlConnection SqlDB_Conn = this.GetSqlDBconn(); 
            DataTable dt  = thefindcl.FindCL(ref SqlDB_Conn);


            SqlDB_Conn.Close();
            SqlDB_Conn = null;
            return dt;
        }
    }

}
