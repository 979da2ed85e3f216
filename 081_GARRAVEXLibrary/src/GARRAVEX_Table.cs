/*
 * Wraps the lookup tables QZH, FLH, ZTC, BGQX, MiJi, Geog, ZRZ and Emy in get, delete and update
 * methods. Each call opens its own connection with U_GetSqlDBconn, passes it by ref to a Cls_*
 * query or command object, and closes it afterwards. Most delete and update methods copy the
 * inherited UserUID and UserPsw into OperationUid and Password before running. The single-key Get
 * overloads and the name/ID lookups read the whole table and then filter it in memory with
 * DataTable.Select. T_Get_Table picks one of the full reads by name and wraps it in a paged
 * source.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Web.UI;
using System.Web.UI.WebControls;

using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_U;
using static ZaltaTro.ClToMod;

namespace GARRAVEXLibrary
{
	/// <summary>
	/// 链接编码库的类
	/// </summary>
	public class GARRAVEX_Table : GARRAVEX_Public
	{
		#region 构造函数
		public GARRAVEX_Table()
		{ }
		#endregion

		/// <summary>
		/// 转义筛选表达式中的单引号
		/// </summary>
		/// <param name="Value">筛选值</param>
		/// <returns>转义后的筛选值</returns>
		private static string EscapeFilter(string Value)
		{
			// Doubling single quotes keeps a value such as O'Neil as one literal inside a
			// DataTable.Select expression, giving QZH='O''Neil'. A null value stays null, and
			// concatenating it yields QZH='', which matches only empty values.
			return Value == null ? null : Value.Replace("'", "''");
		}

		#region 全宗号

		/// <summary>
		/// 查询全宗号的方法
		/// </summary>
		/// <returns>全宗号信息</returns>
		public DataTable T_QZH_Get()
		{
			Cls_GetQZH QZH_Get = new Cls_GetQZH();		//新建Cls_GetQZH
			// This read sets no credentials. The connection is opened for this call only and
			// closed once the table is returned.
			SqlConnection dbcon = U_GetSqlDBconn();
			DataTable dt = QZH_Get.GetQZH(ref dbcon);
			dbcon.Close(); //关闭数据库连接
			dbcon = null;
			return dt;
		}
		public DataTable T_QZH_Get(string QZH)
		{
			DataTable dtTemp = new DataTable();
			// The whole QZH table is read first, and the filter below runs on the client side.
			DataTable dtQZH = T_QZH_Get();
			// Clone copies the columns and constraints but no rows, so the ItemArray values added
			// below fit the schema.
			dtTemp = dtQZH.Clone();
			DataRow[] dr = dtQZH.Select("QZH='"+EscapeFilter(QZH)+"'");
			for (int i = 0;i < dr.Length;i++)
			{
				// ItemArray copies the field values into a new row of dtTemp, so the matches do
				// not stay attached to dtQZH.
				dtTemp.Rows.Add(dr[i].ItemArray);
			}
			// AcceptChanges marks the copied rows as Unchanged, so the result does not look like a
			// set of pending inserts.
			dtTemp.AcceptChanges();
			return dtTemp;
		}
		public void T_QZH_Del(string QZH)
		{
			Cls_ClearQZH QZH_Clear = new Cls_ClearQZH();	//选择使用Cls_ClearQZH
			QZH_Clear.OperationUid = UserUID;
			QZH_Clear.Password = UserPsw;
			QZH_Clear.QZH = QZH;
			SqlConnection con = U_GetSqlDBconn();
			QZH_Clear.ClearQZH(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		public void T_QZH_UpD(string QZH, string QZHName, string Des)
		{
			Cls_UpdateQZH QZH_Upd = new Cls_UpdateQZH();	//选择使用Cls_UpdateQZH
			QZH_Upd.OperationUid = UserUID;
			QZH_Upd.Password = UserPsw;
			QZH_Upd.QZH = QZH;
			QZH_Upd.QZName = QZHName;
			QZH_Upd.Description = Des;
			SqlConnection con = U_GetSqlDBconn();
			QZH_Upd.UpdateQZH(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}

		#endregion

		#region 分类号

		public DataTable T_FLH_Get(string FLH, short St)
		{
			Cls_GetFLH FLH_Get = new Cls_GetFLH();		//选择使用Cls_GetFLH
			// Both an empty string and null reach GetFLH as a null FLH. T_Get_Table relies on this
			// when it passes null.
			if (FLH == "")
			{
				FLH_Get.FLH = null;
			}
			else
			{
				FLH_Get.FLH = FLH;
			}
			FLH_Get.St = St;
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = FLH_Get.GetFLH(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		public void T_FLH_Del(string FLH)
		{
			Cls_ClearFLH FLH_Clear = new Cls_ClearFLH();
			FLH_Clear.OperationUid = UserUID;
			FLH_Clear.Password = UserPsw;
			FLH_Clear.FLH = FLH;
			SqlConnection con = U_GetSqlDBconn();
			FLH_Clear.ClearFLH(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		public void T_FLH_UpD(string FLH,string FLHName,string Des)
		{
			Cls_UpdateFLH FLH_Upd = new Cls_UpdateFLH();//选择使用Cls_UpdateFLH
			FLH_Upd.OperationUid = UserUID;
			FLH_Upd.Password = UserPsw;
			FLH_Upd.FLH  = FLH;
			FLH_Upd.FLName = FLHName;
			FLH_Upd.Description = Des;
                     
			SqlConnection con = U_GetSqlDBconn();
			FLH_Upd.UpdateFLH(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}

		#endregion

		#region 主题词

		/// <summary>
		/// ZTCID is passed on unchanged, including the null that T_Get_Table sends.
		/// </summary>
		public DataTable T_ZTC_Get(string ZTCID)
		{
			Cls_GetZTC ZTC_Get = new Cls_GetZTC();		//选择使用Cls_GetZTC
			ZTC_Get.ZTCID = ZTCID;
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = ZTC_Get.GetZTC(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		public void T_ZTC_Del(string ZTCID)
		{
			Cls_ClearZTC ZTC_Clear = new Cls_ClearZTC();
			ZTC_Clear.OperationUid = UserUID;
			ZTC_Clear.Password = UserPsw;
			ZTC_Clear.ZTCID = ZTCID;
			SqlConnection con = U_GetSqlDBconn();
			ZTC_Clear.ClearZTC(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		public void T_ZTC_UpD(string ZTCID, string ZTC, string Gfc, string FLH, string Des)
		{
			Cls_UpdateZTC ZTC_Upd = new Cls_UpdateZTC();	//选择使用Cls_UpdateZTC
			ZTC_Upd.OperationUid = UserUID;
			ZTC_Upd.Password = UserPsw;
			ZTC_Upd.ZTCID = ZTCID;
			ZTC_Upd.ZTC = ZTC;
			ZTC_Upd.Gfc = Gfc;
			ZTC_Upd.FLH = FLH;
			ZTC_Upd.Description = Des;
			SqlConnection con = U_GetSqlDBconn();
			ZTC_Upd.UpdateZTC(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}

		#endregion

		#region 保管期限

		/// <summary>
		/// 查数据库中的保管期限
		/// </summary>
		/// <returns></returns>
		public DataTable T_BGXQ_Get()
		{
			Cls_GetBGQX BGQX_Get = new Cls_GetBGQX();
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = BGQX_Get.GetBGQX(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		public DataTable T_BGXQ_Get(int ID)
		{
			DataTable dtTemp = new DataTable();
			DataTable dtBGXQ = T_BGXQ_Get();
			dtTemp = dtBGXQ.Clone();
			// ID is an int, so it goes into the filter without quotes and without escaping, for
			// example ID=3.
			DataRow[] dr = dtBGXQ.Select("ID="+ID.ToString());
			for (int i = 0;i < dr.Length;i++)
			{
				dtTemp.Rows.Add(dr[i].ItemArray);
			}
			dtTemp.AcceptChanges();
			return dtTemp;
		}
		/// <summary>
		/// 得到保密期限ID
		/// </summary>
		/// <param name="BGQXName"></param>
		/// <returns></returns>
		public int T_Get_BGQXID(string BGQXName)
		{
			// Returns 0 when no row has that BGQX name. When several rows share the name, the
			// first match wins.
			int ID = 0;
			DataTable dt = T_BGXQ_Get();
			DataRow[] dr = dt.Select("BGQX='"+EscapeFilter(BGQXName)+"'");
			if (dr.Length > 0)
			{
				ID = Convert.ToInt32(dr[0]["ID"]);
			}
			return ID;
		}
		/// <summary>
		/// 通过保密期限ID得到保密期限名称
		/// </summary>
		/// <param name="BGQXID">保密期限ID</param>
		/// <returns></returns>
		public string T_Get_BGQXName(int BGQXID)
		{
			// Returns an empty string when no row has that ID.
			string BGQXName = "";
			DataTable dt = T_BGXQ_Get();
			DataRow[] dr = dt.Select("ID="+BGQXID);
			if (dr.Length > 0)
			{
				BGQXName = (string)dr[0]["BGQX"];
			}
			return BGQXName;
		}
		public void T_BGQX_Del(int ID)
		{
			Cls_ClearBGQX BGQ_Clear = new Cls_ClearBGQX();
			BGQ_Clear.ID = ID;
			BGQ_Clear.OperationUid = UserUID;
			BGQ_Clear.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			BGQ_Clear.ClearBGQX(ref con);
			con.Close(); //关闭数据库连接
			con = null;

		}
		/// <summary>
		/// 修改保密期限
		/// </summary>
		/// <param name="ID"></param>
		/// <param name="BGQX"></param>
		public void T_BGQX_UpD(int ID, string BGQX)
		{
			Cls_UpdateBGQX BGQX_Upd = new Cls_UpdateBGQX();
			BGQX_Upd.ID = ID;
			BGQX_Upd.BGQX = BGQX;
			BGQX_Upd.OperationUid = UserUID;
			BGQX_Upd.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			BGQX_Upd.UpdateBGQX(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		#endregion

		#region 数据表密级

		/// <summary>
		/// 查数据库中的密级
		/// </summary>
		/// <returns></returns>
		public DataTable T_MiJi_Get()
		{
			Cls_GetMj Mj_Get = new Cls_GetMj();
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = Mj_Get.GetMj(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		public DataTable T_MiJi_Get(int ID)
		{
			 DataTable dtTemp = new DataTable();
			 DataTable dtMi = T_MiJi_Get();
			 dtTemp = dtMi.Clone();
			 // This filter uses the MjID column rather than ID, for example MjID=2.
			 DataRow[] dr = dtMi.Select("MjID="+ID.ToString());
			 for (int i = 0;i < dr.Length;i++)
			 {
				 dtTemp.Rows.Add(dr[i].ItemArray);
			 }
			 dtTemp.AcceptChanges();
			 return dtTemp;
		}
		/// <summary>
		/// 通过密级名称得到密级ID
		/// </summary>
		/// <param name="MJName"></param>
		/// <returns></returns>
		public short T_Get_MJID(string MJName)
		{
			// Returns 0 when no row has that Name. Convert.ToInt16 narrows the MjID column to a
			// short.
			short MJID = 0;
			DataTable dt = T_MiJi_Get();
			DataRow[] dr = dt.Select("Name='"+EscapeFilter(MJName)+"'");
			if (dr.Length > 0)
			{
				MJID = Convert.ToInt16(dr[0]["MjID"]);
			}
			return MJID;
		}
		/// <summary>
		/// 通过密级ID得到密级名称
		/// </summary>
		/// <param name="MJID"></param>
		/// <returns></returns>
		public string T_Get_MJName(short MJID)
		{
			// Falls back to this fixed text when the ID is missing, whereas T_Get_BGQXName falls
			// back to an empty string.
			string MJName = "没有该密级";
			DataTable dt = T_MiJi_Get();
			DataRow[] dr = dt.Select("MjID="+MJID);
			if (dr.Length > 0)
			{
				MJName = (string)dr[0]["Name"];
			}
			return MJName;
		}
		/// <summary>
		/// 删除密级信息
		/// </summary>
		/// <param name="MjID"></param>
		public void T_MiJi_Del(int MjID)
		{
			Cls_ClearMj Mi_Clear = new Cls_ClearMj();
			Mi_Clear.MjID = MjID;
			Mi_Clear.OperationUid = UserUID;
			Mi_Clear.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			Mi_Clear.ClearMj(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		/// <summary>
		/// 修改密级信息
		/// </summary>
		/// <param name="MjID">密级ID</param>
		/// <param name="Name">密级名称</param>
		/// <param name="Des">密级描述</param>
		public void T_MiJi_UpD(int MjID,string Name,string Des)
		{
			Cls_UpdateMj Mi_Upd = new Cls_UpdateMj();
			Mi_Upd.MjID = MjID;
			Mi_Upd.Name = Name;
			Mi_Upd.Description = Des;
			Mi_Upd.OperationUid = UserUID;
			Mi_Upd.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			Mi_Upd.UpdateMj(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		#endregion

		#region 地理区

		/// <summary>
		/// 查询数据库中的地理区域
		/// </summary>
		/// <returns></returns>
		public DataTable T_Geog_Get()
		{
			Cls_GetGeog Geog_Get = new Cls_GetGeog();
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = Geog_Get.GetGeog(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		public DataTable T_Geog_Get(string GeogID)
		{
			 DataTable dtTemp = new DataTable();
			 DataTable dtGeog = T_Geog_Get();
			 dtTemp = dtGeog.Clone();
			 // GeogID is a string key, so it is quoted and escaped, unlike the numeric ID filters.
			 DataRow[] dr = dtGeog.Select("GeogID='"+EscapeFilter(GeogID)+"'");
			 for (int i = 0;i < dr.Length;i++)
			 {
				 dtTemp.Rows.Add(dr[i].ItemArray);
			 }
			 dtTemp.AcceptChanges();
			 return dtTemp;
		}
		/// <summary>
		/// 删除地理区域
		/// </summary>
		/// <param name="GeogID">地理区域GeogID</param>
		public void T_Geog_Del(string GeogID)
		{
			Cls_ClearGeog Geog_Clear = new Cls_ClearGeog();
			Geog_Clear.GeogID = GeogID;
			Geog_Clear.OperationUid = UserUID;
			Geog_Clear.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			Geog_Clear.ClearGeog(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		/// <summary>
		/// 修改地理区域
		/// </summary>
		/// <param name="Geog">原地理区域</param>
		/// <param name="Zone">现地理区域</param>
		/// <param name="Des">现地理区域的描述</param>
		public void T_Geog_UpD(string Geog,string Zone,string Des)
		{
			Cls_UpdateGeog Geog_Upd = new Cls_UpdateGeog();
			// Geog identifies the existing area and Zone carries its new value, as the parameter
			// docs state.
			Geog_Upd.Geog = Geog;
			Geog_Upd.Zone = Zone;
			Geog_Upd.Description = Des;
			Geog_Upd.OperationUid = UserUID;
			Geog_Upd.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			Geog_Upd.UpdateGeog(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}

		#endregion

		#region 责任者
		/// <summary>
		/// 查询数据库中的责任者
		/// </summary>
		/// <param name="ID">责任者ID（如果ID为空就查询全部责任者）</param>
		/// <returns></returns>
		public DataTable T_ZRZ_Get(short ID)
		{
			Cls_GetAuthor Author_Get = new Cls_GetAuthor();
			// An ID of 0 leaves Author_Get.ID unset. T_Get_Table passes 0 on this path.
			if (ID != 0)
			{
				Author_Get.ID = ID;
			}
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = Author_Get.GetAuthor(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		public void T_ZRZ_Del(int ID)
		{
			Cls_ClearAuthor Author_Clear = new Cls_ClearAuthor();
			Author_Clear.ID = ID;
			Author_Clear.OperationUid = UserUID;
			Author_Clear.Password = UserPsw;
			SqlConnection con = U_GetSqlDBconn();
			Author_Clear.ClearAuthor(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		public void T_ZRZ_UpD(int ID, string Address, string Author, string Email, 
			string MailBox, string Relation, string Tel, string Zip)
		{
			// Unlike the other update methods shown, this one sets no OperationUid or Password
			// before UpdateAuthor runs.
			Cls_UpdateAuthor Author_Upd = new Cls_UpdateAuthor();
			Author_Upd.ID = ID;
			Author_Upd.Address = Address;
			Author_Upd.Author = Author;
			Author_Upd.Email = Email;
			Author_Upd.MailBox = MailBox;
			Author_Upd.Relation = Relation;
			Author_Upd.Tel = Tel;
			Author_Upd.Zip = Zip;
			SqlConnection con = U_GetSqlDBconn();
			Author_Upd.UpdateAuthor(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		#endregion

		#region 紧急程度
		/// <summary>
		/// 得到紧急程度
		/// </summary>
		/// <returns></returns>
		public DataTable T_Emy_Get()
		{
			// A read with no credentials and no filter. No other method in this class calls it,
			// and T_Get_Table has no case for it.
			Cls_GetEmergency Emergency_Get = new Cls_GetEmergency();
			SqlConnection con = U_GetSqlDBconn();
			DataTable dt = Emergency_Get.GetEmergency(ref con);
			con.Close(); //关闭数据库连接
			con = null;
			return dt;
		}
		#endregion

		/// <summary>
		/// 判读表名和记录总数 返回表对象
		/// </summary>
		/// <param name="TableName">表名</param>
		/// <param name="PageSize">每页显示的记录数</param>
		/// <param name="PageIndex">要显示的页码</param>
		/// <returns>分页表</returns>
		public PagedDataSource T_Get_Table(string TableName, int PageSize, int PageIndex)
		{
			DataTable dtOriginal = new DataTable();
			// ToUpper makes the match case-insensitive, so "miji" selects MIJI. An unknown name
			// leaves dtOriginal as an empty table with no columns, which gives zero pages.
			switch (TableName.ToUpper())
			{
				case "QZH":
					dtOriginal = T_QZH_Get();
					break;
				case "FLH":
					dtOriginal = T_FLH_Get(null, 0);
					break;
				case "ZTC":
					dtOriginal = T_ZTC_Get(null);
					break;
				case "BGXQ":
					dtOriginal = T_BGXQ_Get();
					break;
				case "MIJI":
					dtOriginal = T_MiJi_Get();
					break;
				case "GEOG":
					dtOriginal = T_Geog_Get();
					break;
				case "ZRZ":
					dtOriginal = T_ZRZ_Get(0);
					break;
				default:
					break;
			}
			PagedDataSource pds = new PagedDataSource();
			// DefaultView gives PagedDataSource a list with a known count, and it uses that count
			// to work out PageCount from PageSize.
			pds.DataSource = dtOriginal.DefaultView;
			pds.PageSize = PageSize;
			pds.AllowPaging = true;
			// Clamps an index past the end to the last page, e.g. 25 rows at 10 per page gives 3
			// pages, so a request for index 7 becomes 2. With no rows, or a negative index, the
			// index becomes 0.
			if (PageIndex > pds.PageCount - 1)
			{
				pds.CurrentPageIndex = pds.PageCount - 1;
			}
			else
			{
				pds.CurrentPageIndex = PageIndex;
			}
			if (pds.CurrentPageIndex < 0)
			{
				pds.CurrentPageIndex = 0;
			}
			return pds;
		}
	}
}
