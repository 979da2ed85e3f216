/*
 * Collects the fields of a new catalog node through write-only properties. AC_AddCategory then
 * derives Mode and Kind from the parent and stores the node through Cls_AddCategory. It follows up
 * with extra field values, an owner right and parent reference updates, all keyed by the new ID.
 * Each database step opens its own connection from GetSqlDBconn and closes it right after the
 * call. The setters only store values, so they must all be set before AC_AddCategory runs; unset
 * strings stay null and unset numbers stay 0.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using ZaltaTro;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_U;

namespace GARRAVEX.Catalog
{
	/// <summary>
	///AddCategory 的摘要说明。
	/// </summary>
	public class AddCategory:CatalogBase
	{
		string _Suffix;
		string _Rela;
		string _Subject;
		string _Author;
		string _Tag;
		string _ArchiveNo;
		string _GeogID;
		string _Description;
		string _QZH;
		string _ZTC;
		string _FLH;
		short _Mode;
		short _MJID;
		short _PMode;
		short _Kind;
		short _BGQX;
		long _ToID;
		DateTime _Date;

        /// <summary>
        /// AddCategoryCls can be swapped through AC_Category. AC_AddCategory overwrites its fields
        /// on every call, so only the object carries over, not its earlier values.
        /// </summary>
        Cls_AddCategory AddCategoryCls = new Cls_AddCategory();

		/// <summary>
		/// 将AddCategory设为【新建】
		/// </summary>
		public AddCategory():base()
		{
			_Date=DateTime.Now;
			_Author=UserCName;
		}

		/// <summary>
		///  将AddCategory设为【新建第一级】,并取父目录的MjID
		/// </summary>
		/// <param name="pid">对应数据表CATALOGLEVEL中的父级CID（第0级Pid==-1，第1级Pid==0）</param>
		public AddCategory(long pid):base()
		{
			_Date=DateTime.Now;
			_Author=UserCName;
			// A failed lookup, or a parent with no rows, throws inside the try and is swallowed,
			// leaving _MJID at 0. A later AC_MJID set overrides it.
			try
			{
				CatalogBase o=new CatalogBase();
				DataTable dt=o.GetCatalog(pid);
				_MJID=System.Convert.ToInt16(dt.Rows[0]["MjID"]);//父目录的MjID();
			}
			catch{}
		}

		/// <summary>
		/// 实体类的案卷后缀。
		/// </summary>
		public string AC_Suffix
		{			
			set{ _Suffix=value;}
		}

		/// <summary>
		/// 实体类的展现类型。
		/// </summary>
		public string AC_Rela
		{			
			set{ _Rela=value;}
		}

		/// <summary>
		/// 实体类的目录类型。
		/// </summary>
		public short AC_Mode
		{			
			set{ _Mode=value;}
		}

		/// <summary>
		/// 实体类的案卷名称（中，英文名称）。
		/// </summary>
		public string AC_Subject
		{			
			set{ _Subject=value;}
		}

		/// <summary>
		/// 实体类的编制人。
		/// </summary>
		public string AC_Author
		{			
			set{ _Author=value;}
		}

		/// <summary>
		/// 实体类的关键词识别号。
		/// </summary>
		public string AC_Tag
		{			
			set{ _Tag=value;}
		}

		/// <summary>
		/// 实体类的编制时间。
		/// </summary>
		public DateTime AC_Date
		{			
			set{ _Date=value;}
		}

		/// <summary>
		/// 实体类的门类Id。
		/// </summary>
		public short AC_MJID
		{			
			set{ _MJID=value;}
		}

		/// <summary>
		/// AC_ArchiveNo 的摘要说明。
		/// </summary>
		public string AC_ArchiveNo
		{			
			set{ _ArchiveNo=value;}
		}

		/// <summary>
		/// 实体类AC_QZH 的摘要说明。
		/// </summary>
		public string AC_QZH
		{			
			set{ _QZH=value;}
		}

		/// <summary>
		/// 实体类的保密字。可以动态取值
		/// </summary>
		public string AC_GeogID
		{			
			set{ _GeogID=value;}
		}

		/// <summary>
		/// 实体类的案卷描述。
		/// </summary>
		public string AC_Description
		{			
			set{ _Description=value;}
		}

		/// <summary>
		/// 实体类的父及Id。
		/// </summary>
		public long AC_ToID
		{			
			set{ _ToID=value;}
		}

		/// <summary>
		/// 实体类的保管期限。
		/// </summary>
		public short AC_BGQX
		{			
			set{ _BGQX=value;}
		}

		/// <summary>
		/// 实体类的中图分类号。
		/// </summary>
		public string AC_ZTC
		{			
			set{ _ZTC=value;}
		}

		/// <summary>
		/// 实体类的国家分类号。
		/// </summary>
		public string AC_FLH
		{			
			set{ _FLH=value;}
		}
        /// <summary>
        /// 增加新的类型
        /// </summary>
        public Cls_AddCategory AC_Category
        {
            get { return AddCategoryCls; }
            set { AddCategoryCls = value; }
        }


        /// <summary>
        /// 增加
        /// </summary>
		public long AC_AddCategory()
		{	
			//找出父节点的Mode
			if(_ToID>0)
			{
				// Only the first row of the parent's catalog record is read. A root node (ToID 0
				// or less) uses Mode 1 instead.
				_PMode=System.Convert.ToInt16(GetCatalog(_ToID).Rows[0]["Mode"]);
			}
			else
			{
				_PMode=1;
			}
			// Values below 50 are treated as a kind. For example, _Mode 20 under a parent with
			// Mode 3 stores Kind 20 and Mode 3; _Mode 55 keeps Mode 55 and stores Kind 0.
			if(_Mode<50)
			{
				_Kind=_Mode;
				_Mode=_PMode;
			}
			else
			{
				_Kind=0;
			}
			//非【案卷】类型不存储原文编号
			if(_Suffix!="#Archive")
			{
				// The suffix is compared with the literal, so any other suffix, including null,
				// clears the archive number.
				_ArchiveNo=string.Empty;
			}

            //存储后缀值：_Suffix [4,5,6,7,20,21]另加['#Sys']系统内部保留类型
            AddCategoryCls.Operation = "新建类型";
            AddCategoryCls.OperationUid = UserUID;
            AddCategoryCls.Password = UserPsw;
            AddCategoryCls.CategorySuffix = _Suffix;
            AddCategoryCls.Rela = _Rela;
            AddCategoryCls.Mode = _Mode; //新类型只有为[10,2,3...]时有效,其它时保存的是其父节点的Mode值
            AddCategoryCls.Kind = _Kind; //新类型为[50系列...]时有效,其它时保存的是其0值

            AddCategoryCls.CategoryName = _Subject;
            AddCategoryCls.ArchiveNO = _ArchiveNo;
            AddCategoryCls.Author = _Author;
            AddCategoryCls.CategoryTag = _Tag;
            AddCategoryCls.QZH = _QZH;
            AddCategoryCls.BGQX = _BGQX;
            AddCategoryCls.GeogID = _GeogID;
            AddCategoryCls.MjID = _MJID;
            AddCategoryCls.Description = _Description;
            // Tier is set to 1 here whatever depth ToID implies.
            AddCategoryCls.Tier = 1;
            AddCategoryCls.ToID = _ToID;

            System.Data.SqlClient.SqlConnection cn = GetSqlDBconn();
            DataTable dt = AddCategoryCls.AddCategory(ref cn);
            // The connection is closed before the returned table is read; the DataTable is
            // disconnected, so its rows stay readable.
            cn.Close();
            cn = null;

            // The new node's ID comes from the first row and drives every later step, so those
            // steps run only after the insert returns. An empty result throws here.
            long cId = Convert.ToInt64(dt.Rows[0]["ID"]);

			//存储fileDate值
			ReFieldValue(cId,"FileDate",_Date.ToShortDateString());

			//存储新建类型的管理角色（非案卷类型）
			if(_Suffix!="#Archive")
			{
				//本Uid，本ID,全部权限
				AddUserRight(UserUID,cId,32767);
			}

			//存储ZTC值
			if(_ZTC!=string.Empty)
			{
				ReFieldValue(cId,"ZTC",_ZTC);
			}

			//存储FLH值
			if(_FLH!=string.Empty)
			{
				ReFieldValue(cId,"FLH",_FLH);
			}

			//刷新Archive、Archives、Item、Items中MasterID,MasterName
			if(_ToID>0)
			{
				// References are refreshed only under a real parent; a root node skips this step.
				UpdateOtherFieldRefers(_ToID,cId);
			}

			return cId;
		}
		
		/// <summary>
		/// "新建区"-- 为指定CID增加用户权限
		/// </summary>
		/// <param name="UID"></param>
		/// <param name="CID"></param>
		/// <param name="Slrole"></param>
		private void AddUserRight(int UID,long CID,short Slrole)
		{
			//UserRight增加
            Cls_AddUserRight AddUserRightCls = new Cls_AddUserRight();
            // OperationUid is the acting user and Uid is the user receiving the right.
            // AC_AddCategory passes the current user for both.
            AddUserRightCls.OperationUid = UserUID;
            AddUserRightCls.Password = UserPsw;
            AddUserRightCls.ID = CID;
            AddUserRightCls.Uid = UID;
            AddUserRightCls.SlMj = 1;
            AddUserRightCls.Slrole = Slrole;

            System.Data.SqlClient.SqlConnection cn = GetSqlDBconn();
            AddUserRightCls.AddUserRight(ref cn);
            cn.Close();
            cn = null;
        }

		/// <summary>
		/// 刷新Archive、Archives、Item、Items中MasterID,MasterName
		/// </summary>
		private void UpdateOtherFieldRefers(long PID,long CID)
		{

            Cls_UpdateOtherFieldRefers updateOtherFieldRefersCls = new Cls_UpdateOtherFieldRefers();

            System.Data.SqlClient.SqlConnection cn = GetSqlDBconn();
            updateOtherFieldRefersCls.OperationUid = UserUID;
            updateOtherFieldRefersCls.Password = UserPsw;
            // The sending server and database names come from SerSVName and SerDBName, with the
            // parent ID as FromCID and the new ID as CID.
            updateOtherFieldRefersCls.FromDatabaseName = SerDBName; //发生端
            updateOtherFieldRefersCls.FromServerName = SerSVName;
            updateOtherFieldRefersCls.CID = CID;
            updateOtherFieldRefersCls.FromCID = PID;
            updateOtherFieldRefersCls.UpdateOtherFieldRefers(ref cn);
            cn.Close();
            cn = null;
        }
	}
}
