/*
 * Creates a category record from values set through write-only properties. AC_AddCategory reads
 * the parent's Mode and splits the caller's Mode into Mode and Kind. It then copies every field
 * onto the shared Cls_AddCategory request object and runs it on a fresh connection. The new ID
 * comes from the first returned row. Follow-up calls, each on its own connection, grant the
 * current user a right, write the ZTC and FLH field values, and refresh field references from the
 * parent. The constructor reads the session's UserCName, so this class must be created inside a
 * request whose session holds "cur_CName".
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using ZaltaTro;
using static ZaltaTro.ClTo_A;

namespace GARRAVEXLibrary
{
	/// <summary>
	/// 新建类别
	/// </summary>
	public class GARRAVEX_AddCategory : GARRAVEX_Public
	{
	
		#region "字段"
		
		/// <summary>
		/// 分类前辍。
		/// </summary>
		private string _Suffix;
		/// <summary>
		/// 相关类别
		/// </summary>
		private string _Rela;
		/// <summary>
		/// 类别名称
		/// </summary>
		private string _Subject;
		/// <summary>
		/// 作者
		/// </summary>
		private string _Author;
		/// <summary>
		/// 类别标签，用于查询
		/// </summary>
		private string _Tag;
		/// <summary>
		/// 档案号
		/// </summary>
		private string _ArchiveNo;
		/// <summary>
		/// 地理ID
		/// </summary>
		private string _GeogID;
		/// <summary>
		/// 描述
		/// </summary>
		private string _Description;
		/// <summary>
		/// 全宗号
		/// </summary>
		private string _QZH;
		/// <summary>
		/// 主题词
		/// </summary>
		private string _ZTC;
		/// <summary>
		/// 分类号
		/// </summary>
		private string _FLH;
		/// <summary>
		/// 类别
		/// </summary>
		private short _Mode;
		/// <summary>
		/// 密级ID
		/// </summary>
		private short _MJID;
		/// <summary>
		/// 父类别类别
		/// </summary>
		private short _PMode;
		/// <summary>
		/// 专业类型
		/// </summary>
		private short _Kind;
		/// <summary>
		/// 报告期限
		/// </summary>
		private short _BGQX;
		/// <summary>
		/// 父级目录
		/// </summary>
		private long _ToID;
		/// <summary>
		/// 创建日期
		/// </summary>
		private DateTime _Date;

		/// <summary>
		/// Request object reused by AC_AddCategory. AC_Category lets callers preset or swap it, but
		/// AC_AddCategory overwrites each property it fills on every call.
		/// </summary>
		private Cls_AddCategory AddCategory = new Cls_AddCategory();

		#endregion

		#region "属性"
		
		/// <summary>
		/// 分类前辍。属性
		/// </summary>
		public string AC_Suffix
		{
			set
			{
				this._Suffix = value;
			}
		}
		/// <summary>
		/// 相关类别
		/// </summary>
		public string AC_Rela
		{
			set
			{
				this._Rela = value;
			}
		}
		/// <summary>
		/// 档案类别
		/// </summary>
		public short AC_Mode
		{
			set
			{
				this._Mode =  value;
			}
		}
		/// <summary>
		/// 类别名称。属性
		/// </summary>
		public string AC_Subject
		{
			set
			{
				this._Subject = value;
			}
		}
		/// <summary>
		/// 档案作者
		/// </summary>
		public string AC_Author
		{
			set
			{
				this._Author = value;
			}
		}
		/// <summary>
		/// 类别标签。属性
		/// </summary>
		public string AC_Tag
		{
			set
			{
				this._Tag = value;
			}
		}

		/// <summary>
		/// 日期
		/// </summary>
		public DateTime AC_Date
		{
			set
			{
				this._Date = value;
			}
		}

		/// <summary>
		/// 密级
		/// </summary>
		public short AC_MJID
		{
			set
			{
				this._MJID = value;
			}
		}
		/// <summary>
		/// 档案号。属性
		/// </summary>
		public string AC_ArchiveNo
		{
			set
			{
				this._ArchiveNo = value;
			}
		}
		/// <summary>
		/// 全宗号。属性
		/// </summary>
		public string AC_QZH
		{
			set
			{
				this._QZH = value;
			}
		}
		/// <summary>
		/// 地理ID。属性
		/// </summary>
		public string AC_GeogID
		{
			set
			{
				this._GeogID = value;
			}
		}
		/// <summary>
		/// 描述。属性
		/// </summary>
		public string AC_Description
		{
			set
			{
				this._Description = value;
			}
		}
		/// <summary>
		/// 父亲级。属性
		/// </summary>
		public long AC_ToID
		{
			set
			{
				this._ToID = value;
			}

		}
		/// <summary>
		/// 报告期限类型。当前类别是任务时，这项才有效。属性
		/// </summary>
		public short AC_BGQX
		{
			set
			{
				this._BGQX = value;
			}
		}
		/// <summary>
		/// 主题词
		/// </summary>
		public string AC_ZTC
		{
			set
			{
				this._ZTC = value;
			}
		}
		/// <summary>
		/// 分类号
		/// </summary>
		public string AC_FLH
		{
			set
			{
				this._FLH = value;
			}
		}
		/// <summary>
		/// 类
		/// </summary>
		public Cls_AddCategory AC_Category 
		{
			get
			{
				return AddCategory;
			}
			set
			{
				AddCategory = value;
			}
		}
		/// <summary>
		/// Defaults the creation date to now and the author to the session user's name; the AC_Date
		/// and AC_Author setters can replace both afterwards.
		/// </summary>
		public GARRAVEX_AddCategory()
		{
			this._Date = DateTime.Now;
			this._Author = base.UserCName;
		}

		#endregion

		#region "函数"

		/// <summary>
		/// 新建客户端类别
		/// </summary>
		/// <returns></returns>
		public long AC_AddCategory()
		{
			// A positive ToID means the category has a parent, and the parent's Mode is read from
			// the first row of P_GetCatalog; an empty result would throw on Rows[0]. Without a
			// parent the parent mode is 1.
			if (this._ToID > 0)
			{
				this._PMode = Convert.ToInt16(P_GetCatalog(this._ToID).Rows[0]["Mode"]);
			}
			else
			{
				this._PMode = 1;
			}
			// A Mode below 50 is a kind, not a mode: e.g. Mode 3 under a parent of Mode 50 gives
			// Kind 3 and Mode 50. Mode 50 or above is kept, with Kind 0. The fields are
			// overwritten, so a second call on the same instance starts from the changed Mode.
			if (this._Mode < 50)
			{
				this._Kind = this._Mode;
				this._Mode = this._PMode;
			}
			else
			{
				this._Kind = 0;
			}
			// The archive number is kept only when the suffix is exactly "#Archive"
			// (case-sensitive); every other suffix sends an empty archive number.
			if (this._Suffix != "#Archive")
			{
				this._ArchiveNo = string.Empty;
			}
			this.AddCategory.Operation = "新建类型";
			this.AddCategory.OperationUid = base.UserUID;
			this.AddCategory.Password = base.UserPsw;
			this.AddCategory.CategorySuffix = this._Suffix;
			this.AddCategory.Rela = this._Rela;
			this.AddCategory.Mode = this._Mode;
			this.AddCategory.Kind = this._Kind;
			this.AddCategory.CategoryName = this._Subject;
			this.AddCategory.ArchiveNO = this._ArchiveNo;
			this.AddCategory.Author = this._Author;
			this.AddCategory.CategoryTag = this._Tag;
			this.AddCategory.QZH = this._QZH;
			this.AddCategory.BGQX = this._BGQX;
			this.AddCategory.GeogID = this._GeogID;
			this.AddCategory.MjID = this._MJID;
			this.AddCategory.Description = this._Description;
			// Tier is always 1 here, whatever the parent's depth.
			this.AddCategory.Tier = 1;
			this.AddCategory.ToID = this._ToID;
			// The connection is closed right after the insert; each later step opens and closes
			// its own connection.
			SqlConnection Mysqlconn = base.U_GetSqlDBconn();
			DataTable R_Rs =  this.AddCategory.AddCategory(ref Mysqlconn);
			Mysqlconn.Close();
			Mysqlconn = null;
			// The insert's result table must have a row with an "ID" column; that value is the new
			// category's ID used by every step below.
			long CID = Convert.ToInt64(R_Rs.Rows[0]["ID"]);
			if (this._Suffix != "#Archive")
			{
				// Only non-archive categories get a right for the creating user, with role value
				// 32767.
				this.AC_AddUserRight(base.UserUID, CID, 32767);
			}
			
			// ZTC and FLH are written as separate field updates after the insert, because they
			// need the new CID.
			if (this._ZTC != string.Empty)
			{
				base.P_ReFieldValue(CID, "ZTC", this._ZTC);
			}
			if (this._FLH != string.Empty)
			{
				base.P_ReFieldValue(CID, "FLH", this._FLH);
			}
			// For a child category, field references are refreshed from the parent (FromCID) onto
			// the new category (CID).
			if (this._ToID > 0)
			{
				AC_UpdateOtherFieldRefers(this._ToID, CID);
			}
			return CID;
		}

		/// <summary>
		/// Adds a right for UID on category CID with SlMj fixed at 1 and the given role. The
		/// request is sent with the session user's credentials, whoever UID is.
		/// </summary>
		private void AC_AddUserRight(int UID, long CID, int Slrole)
		{
			Cls_AddUserRight AddUserRight = new Cls_AddUserRight();
			AddUserRight.OperationUid = base.UserUID;
			AddUserRight.Password = base.UserPsw;
			AddUserRight.ID = CID;
			AddUserRight.Uid = UID;
			AddUserRight.SlMj = 1;
			AddUserRight.Slrole = Slrole;
			SqlConnection MysqlDBconnT = base.U_GetSqlDBconn();
			AddUserRight.AddUserRight(ref MysqlDBconnT);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
		}

		/// <summary>
		/// 调用存储过程根据传进来的关联目录id(PID)更新本类别下所有子类别中相关联的其他字段内容
		/// </summary>
		/// <param name="PID"></param>
		/// <param name="CID"></param>
		private void AC_UpdateOtherFieldRefers(long PID, long CID)
		{
			// Parent and child are both named by ID, and the source server and database are taken
			// from the session's current SerSVName and SerDBName.
			ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers UpdateOtherFieldRefers = new ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers();
			SqlConnection MysqlDBconnT = base.U_GetSqlDBconn();
			UpdateOtherFieldRefers.OperationUid = base.UserUID;
			UpdateOtherFieldRefers.Password = base.UserPsw;
			UpdateOtherFieldRefers.FromDatabaseName = base.SerDBName;
			UpdateOtherFieldRefers.FromServerName = base.SerSVName;
			UpdateOtherFieldRefers.CID = CID;
			UpdateOtherFieldRefers.FromCID = PID;
			UpdateOtherFieldRefers.UpdateOtherFieldRefers(ref MysqlDBconnT);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
		}
		#endregion

	}

}
