using System;
using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_B;
using static ZaltaTro.ClTo_A;
using ZaltaTro;
using static ZaltaTro.ClTo_M;
using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_D;

namespace GARRAVEX.Catalog 
{
	/// <summary>
	/// Search_Super 超级检索
	/// </summary>
	public class Search_Super:CatalogBase 
	{
		#region 构造
		public Search_Super()
		{
		}
		#endregion //构造
		#region 方法
		public string GetFinMj()
		{
			// 返回超级检索权限的密级名称; 没有权限时返回提示
			int Mj = 255;
			string Str = "";
			ZaltaTro.ClTo_G.Cls_GetFindMj fm = new ZaltaTro.ClTo_G.Cls_GetFindMj();
			Cls_GetMjName gm = new Cls_GetMjName();
			SqlConnection conn = new SqlConnection();//设置连接对象
			fm.OperationUid =  UserUID;
			fm.Password = UserPsw;
			conn = GetSqlDBconn();
			Mj = fm.GetFindMj(ref conn);
			if (Mj != 255)
			{
				gm.MjID = Mj;
				Str = gm.GetMjName(ref conn);
			}
			else
			{
				Str = "你没有超级检索权";
			}
			conn.Close();
			conn = null;
			return Str;
		} // ENG  public string GetFinMj()
		public DataTable SuperSearch(long CID,string SearKey,
			bool OnlyArchive,bool OnlyNOArchive,bool OtherField,
			bool CateGory,bool Entry,bool FullText,int Year,string Order,short XML)
		{
			// 描述: 超级检索
			// v0.0.1
			// 参数: CID 用户CID; SearKey 检索关键字 OnlyArchive 只归档推荐 OnlyNOArchive 只未归档推荐; OtherField 其它字段?
			//       CateGory 类型检索 Entry 外文条目 FullText 全文检索 Year 年限; XML 0,为档案级 1 为当前文件级 2为目录级别
			string t1,t2;
			DateTime now = DateTime.Now;
			DateTime ystd = now.AddDays(-365*Year);
			t1 = ystd.ToShortDateString();
			t2  = System.DateTime.Now.ToShortDateString(); 
			return this.SuperSearch(CID, SearKey,
				OnlyArchive, OnlyNOArchive, OtherField,
				CateGory, Entry, FullText,t1, t2, Order,XML);
		} // END public DataTable SuperSearch(long CID,string SearKey,

		public DataTable SuperSearch(long CID,string SearKey,
			bool OnlyArchive,bool OnlyNOArchive,bool OtherField,
			bool CateGory,bool Entry,bool FullText,int Year,string Order)
		{
			// 描述: 超级检索
			// v0.0.1
			// 参数: CID 用户CID; SearKey 检索关键字 OnlyArchive 只归档推荐 OnlyNOArchive 只未归档推荐; OtherField 其它字段?
			//       CateGory 类型检索 Entry 外文条目 FullText 全文检索 Year 年限
			string t1,t2;
			DateTime now = DateTime.Now;
			DateTime ystd = now.AddDays(-365*Year);
			t1 = ystd.ToShortDateString();
			t2  = System.DateTime.Now.ToShortDateString(); 
			return this.SuperSearch(CID, SearKey,
				OnlyArchive, OnlyNOArchive, OtherField,
				CateGory, Entry, FullText,t1, t2, Order);
		} // END public DataTable SuperSearch(long CID,string SearKey,

		public DataTable SuperSearch(long CID,string SearKey,
			bool OnlyArchive,bool OnlyNOArchive,bool OtherField,
			bool CateGory,bool Entry,bool FullText,string T1,string T2,string Order,short XML)
		{
			//描述: 超级检索
			// v0.0.2
			// 参数: CID 用户CID 
			//       SearKey 检索关键字 
			//       OnlyArchive 只归档推荐 
			//       OnlyNOArchive 只未归档推荐
			//       OtherField 其它字段?
			//       CateGory 类型检索 
			//       Entry 外文条目 
			//       FullText 全文检索 
			//       XML 0,为档案级 1 为当前文件级 2为目录级别
			//       T1 检索开始时间 T2 终止时间 (自AllFindNew修改而来)

			short _otherField = 0;
			short _cateGory = 0;//分类目录标识符0 avd可以检索的保管单位,档案馆分类目录,单位分类目录 <br>1 档案馆分类目录 <br>2 单位分类目录 <br>5 已归档推荐 <br>6 未归档推荐
			short entry = 0;
			
			short fullText = 0;
			if(OtherField)
			{
				_otherField = 1;

			}
			if(CateGory)
			{
				_cateGory = 1;
			} 
			if(Entry)
			{
				entry = 1;
			} 
			if(FullText)
			{
				fullText = 1;
			}
			if(OnlyArchive)
			{
				if(CateGory)
				{
					_cateGory = 5;
				}
				if(Entry)
				{
					entry = 5;
				}
			}
			if(OnlyNOArchive)
			{
				if(CateGory)
				{
					_cateGory =  6;
				}
				if(Entry)
				{
					entry =  6;
				}
			}

			DataTable table;
			ZaltaTro.ClTo_A.Cls_AllFind af = new Cls_AllFind();
			af.CID = CID;
			af.Catalog = entry;
			af.CateGory = _cateGory;
			af.FullText = fullText;
			if(SearKey.Length > 1)
			{
				if(SearKey.Substring(0,1)=="(" && SearKey.LastIndexOf("like") != -1)//兼容机构人名
				{// (file_rcvunit_name like '%%###%档案馆%')		
					af.KeyX = "%%###" + SearKey;
				}
				else if(SearKey.Substring(0,1)=="%") // 兼容检全文
				{
					af.KeyX =  SearKey;
				}
				else
				{
					af.KeyX = SearKey;
				}
			}
			else
			{
				af.KeyX = SearKey;
			}
			af.OtherField = _otherField;
			af.T1 = T1;
			DateTime t = Convert.ToDateTime(T2);
			t = t.AddDays(1);
			T2 = t.AddTicks(-1).ToString();
			af.T2 = T2;  
			af.OperationUid =  UserUID;
			af.Password = UserPsw;
			af.XML = XML;
			af.StrOrder = Order;
			SqlConnection conn = new SqlConnection();//设置连接对象
			conn = GetSqlDBconn();
			//根据用户的密码和用户名(编号)调用AllFind函数
			table = af.AllFind(ref conn);
			conn.Close();
			conn = null;
			return table;

		} // END public DataTable SuperSearch(

		public DataTable SuperSearch(long CID,string SearKey,
			bool OnlyArchive,bool OnlyNOArchive,bool OtherField,
			bool CateGory,bool Entry,bool FullText,string T1,string T2,string Order)
		{
			return this.SuperSearch(CID, SearKey, OnlyArchive, OnlyNOArchive, OtherField,CateGory, Entry, FullText, T1,T2, Order, -888);
		} // END public DataTable SuperSearch(
		#endregion //方法
	}// END public cls
} // END namespace GARRAVEX.Catalog
