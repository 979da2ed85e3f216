/*
 * Reads and changes the 全宗 table through Cls_ command objects. Each runs on a fresh connection
 * from GetSqlDBconn that is closed right after the call. The single-key lookup reuses the full
 * read and filters it in memory.
 */
using System.Data;
using System.Data.SqlClient;
using ZaltaTro;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_U;

namespace GARRAVEX.MisTable
{
	/// <summary>
	/// QZH 的摘要说明。
	/// </summary>
	public class QZH: UserConn.UserConn
	{
		public QZH()
		{
		}

		/// <summary>
		/// 读取「全宗表」
		/// </summary>
		/// <returns></returns>
        public DataTable QZH_Get()
        {
            Cls_GetQZH qzh = new Cls_GetQZH();
            System.Data.SqlClient.SqlConnection cn = GetSqlDBconn();
            DataTable dt = qzh.GetQZH(ref cn);
            cn.Close();
            cn = null;
            return dt;
        }
		/// <summary>
		///  根据指定的全宗号，查出全宗表中的对应记录
		/// </summary>
		/// <param name="QZH">全宗号</param>
		/// <returns>与此全宗号相匹配的群宗记录</returns>
		public DataTable QZH_Get(string QZH)
		{
			DataTable dtQZH = new DataTable(); 

            // Every lookup loads the whole table. Clone gives dtQZH the same columns with no rows,
            // so matches can be copied in by ItemArray.
            DataTable dt = QZH_Get();		// 从全宗表获取全部群宗信息
			dtQZH = dt.Clone();	
			// Single quotes are doubled for the filter expression and a null key becomes empty:
			// A'B gives QZH='A''B'.
			DataRow[] rows = dt.Select("QZH='" + (QZH ?? string.Empty).Replace("'", "''") + "'");	// 查询出当前群宗记录

			for(int i=0; i<rows.Length; i++)
			{
				dtQZH.Rows.Add(rows[i].ItemArray);				// 将当前行放入新表中
			}
			// Copied rows are marked Unchanged, so the result looks freshly loaded. No match
			// returns an empty table with the same columns.
			dtQZH.AcceptChanges();

			return dtQZH;
		}
		
		
		/// <summary>
		/// 完成删除一个群宗记录的功能。
		/// </summary>
		/// <param name="QZH">要删除的全宗号</param>
		public void QZH_Del(string QZH)
		{
            Cls_ClearQZH clsdelQZH = new Cls_ClearQZH();
            // Each write sends the current user's id and password along with the command.
            clsdelQZH.OperationUid = UserUID;
            clsdelQZH.Password = UserPsw;
            clsdelQZH.QZH = QZH;

            System.Data.SqlClient.SqlConnection cn = GetSqlDBconn();
            clsdelQZH.ClearQZH(ref cn);
            cn.Close();
            cn = null;
		}

		/// <summary>
		/// 完成修改一个群宗记录的功能。
		/// </summary>
		/// <param name="QZH">要修改的全宗号</param>
		/// <param name="QZHName">群宗号名称</param>
		/// <param name="Des">描述</param>
		public void QZH_UpD(string QZH,string  QZHName,string Des)
		{
            Cls_UpdateQZH clsUpdQZH = new Cls_UpdateQZH();
            clsUpdQZH.OperationUid = UserUID;
            clsUpdQZH.Password = UserPsw;
            clsUpdQZH.QZH = QZH;
            clsUpdQZH.QZName = QZHName;
            clsUpdQZH.Description = Des;

            SqlConnection sqlDBconn = GetSqlDBconn();
            clsUpdQZH.UpdateQZH(ref sqlDBconn);
            sqlDBconn.Close();
            sqlDBconn = null;
		}
	}
}
