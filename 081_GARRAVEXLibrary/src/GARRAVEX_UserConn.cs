/*
 * Stores the current user's identity and database target in the ASP.NET session under fixed keys,
 * and opens connections from them. U_GetSqlDBconn connects with the session's server, database and
 * role credentials through Cls_ConnectDb. The other methods use that connection to look up the
 * user's UID, display name and admin status. The string getters call ToString on the session
 * value, so reading one before its key is set throws NullReferenceException. UserUID gives 0
 * instead.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_I;
using static ZaltaTro.ClTo_G;



namespace GARRAVEXLibrary
{
	public class GARRAVEX_UserConn
	{
		public GARRAVEX_UserConn()
		{
		}

		#region "新建、修改属性类"
		/// <summary>
		/// 基本信息:当前用户名
		/// </summary>
		public string UserName
		{
			get
			{
				return System.Web.HttpContext.Current.Session["cur_Name"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["cur_Name"] = value;
			}
		}
		/// <summary>
		/// 基本信息:当前用户密码
		/// </summary>
		public string UserPsw
		{
			get
			{
				return System.Web.HttpContext.Current.Session["m_sPwd"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["m_sPwd"] =  value;
			}
		}
		/// <summary>
		/// 基本信息:当前用户Uid
		/// </summary>
		public int UserUID
		{
			get
			{
				// Convert.ToInt32 returns 0 for a missing (null) entry, unlike the string
				// properties, which throw.
				return Convert.ToInt32(System.Web.HttpContext.Current.Session["m_iUId"]);
			}
			set
			{
				System.Web.HttpContext.Current.Session["m_iUId"] = value;
			}
		}
		/// <summary>
		/// 基本信息:当前用户姓名
		/// </summary>
		public string UserCName
		{
			get
			{
				return System.Web.HttpContext.Current.Session["cur_CName"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["cur_CName"] = value;
			}
		}
		/// <summary>
		/// 基本信息:当前用户所在服务器
		/// </summary>
		public string SerSVName
		{
			get
			{
				return System.Web.HttpContext.Current.Session["c_sv"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["c_sv"] = value;
			}
		}
		/// <summary>
		/// 基本信息:当前用户所在数据库
		/// </summary>
		public string SerDBName
		{
			get
			{
				return System.Web.HttpContext.Current.Session["c_db"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["c_db"] = value;
			}
		}
		/// <summary>
		/// 基本信息:角色用户名
		/// </summary>
		public string SerRoleName
		{
			get
			{
				return System.Web.HttpContext.Current.Session["Role_usr"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["Role_usr"] = value;
			}
		}
		/// <summary>
		/// 基本信息:角色用户密码
		/// </summary>
		public string SerRolePsw
		{
			get
			{
				return System.Web.HttpContext.Current.Session["Role_pwd"].ToString();
			}
			set
			{
				System.Web.HttpContext.Current.Session["Role_pwd"] = value;
			}
		}
		#endregion
		
		/// <summary>
		/// 获得SQL数据库连接
		/// </summary>
		/// <returns></returns>
		public SqlConnection U_GetSqlDBconn()
		{
			Cls_ConnectDb belnezoConnectDb = new Cls_ConnectDb();
			SqlConnection MysqlDBconn = new SqlConnection();
			
			#region "配置数据库"
			
			// The connection logs in with the role account (Role_usr/Role_pwd); the user's own UID
			// and password are given separately to each request object.
			belnezoConnectDb.ServerName = this.SerSVName;
			belnezoConnectDb.DatabaseName = this.SerDBName;
			belnezoConnectDb.User_uid = this.SerRoleName;
			belnezoConnectDb.User_Pwd = this.SerRolePsw;
			// Callers own the returned connection; every caller in these files closes it after one
			// request.
			MysqlDBconn = belnezoConnectDb.Connect(null);
			
			#endregion
			
			return MysqlDBconn;
		}
		/// <summary>
		/// 重置所在服务器和所在数据库
		/// </summary>
		/// <param name="SV"></param>
		/// <param name="DB"></param>
		public void U_ReSet(string SV, string DB)
		{
			// Order matters: U_Get_UID connects with the new server and database, and U_Get_CName
			// reads the UserUID stored just before it.
			this.SerSVName = SV;
			this.SerDBName = DB;
			this.UserUID = U_Get_UID();
			this.UserCName = U_Get_CName();
		}
		
		/// <summary>
		/// 获得用户UID
		/// </summary>
		/// <returns></returns>
		public int U_Get_UID()
		{
			Cls_IsUserName sldisusername = new Cls_IsUserName();
			sldisusername.UserName = this.UserName;
			sldisusername.Password = this.UserPsw;
			SqlConnection MysqlDBconn = U_GetSqlDBconn();
			// The value returned by IsUserName is used as the UID as it is.
			int UserUID =  sldisusername.IsUserName(ref MysqlDBconn);
			MysqlDBconn.Close();
			MysqlDBconn = null;
			return UserUID;
		}
		/// <summary>
		/// 根据用户名和密码获得用户UID
		/// </summary>
		/// <param name="UName"></param>
		/// <param name="Psw"></param>
		/// <returns></returns>
		public int U_Get_UID(string UName,string Psw)
		{
			Cls_IsUserName sldisusername = new Cls_IsUserName();
			sldisusername.UserName = UName;
			sldisusername.Password = Psw;
			SqlConnection MysqlDBconn = U_GetSqlDBconn();
			int UserUID =  sldisusername.IsUserName(ref MysqlDBconn);
			MysqlDBconn.Close();
			MysqlDBconn = null;
			return UserUID;
		}

		/// <summary>
		/// 获得用户名
		/// </summary>
		/// <returns></returns>
		public string U_Get_CName()
		{
			Cls_GetUserName sldgetusername = new Cls_GetUserName();
			sldgetusername.OperationUid = this.UserUID;
			SqlConnection MysqlDBconn = U_GetSqlDBconn();
			sldgetusername.GetUserName(ref MysqlDBconn);
			MysqlDBconn.Close();
			MysqlDBconn = null;
			string UserName = string.Empty;
			// Keeps only the text after the last backslash: "A\B\C" gives "C"; a name with no
			// backslash is returned whole.
			if(sldgetusername.UserCName.LastIndexOf("\\")!=-1)
			{
				UserName = sldgetusername.UserCName.Substring(sldgetusername.UserCName.LastIndexOf("\\") + 1);
			}
			else
			{
				UserName = sldgetusername.UserCName;
			}
			return UserName;
		}
		
		/// <summary>
		/// 判断是否是管理员
		/// </summary>
		/// <returns></returns>
		public bool U_IsAdmin()
		{
			ZaltaTro.ClTo_I.Cls_IsSysAdmin sldissysadmin = new ZaltaTro.ClTo_I.Cls_IsSysAdmin();
			sldissysadmin.OperationUid = this.UserUID;
			sldissysadmin.Password = this.UserPsw;
			SqlConnection MysqlDBconn = U_GetSqlDBconn();
			int isSysAdmin = sldissysadmin.IsSysAdmin(ref MysqlDBconn);
			MysqlDBconn.Close();
			MysqlDBconn = null;
			// Only a result of exactly 1 counts as admin; any other value gives false.
			if(isSysAdmin == 1)
			{
				return true;
			}
			else
			{
				return false;
			}
		}
	}
}
