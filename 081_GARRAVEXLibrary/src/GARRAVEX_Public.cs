/*
 * Adds catalog and user lookups on top of the session and connection layer in GARRAVEX_UserConn.
 * Each public method fills one ZaltaTro request object with the session's UserUID and UserPsw. It
 * then runs the request on a new connection from U_GetSqlDBconn and closes that connection before
 * returning. P_ReplaceImg is a larger flow: it rewrites local file references in HTML text and
 * stores each matching uploaded file through ClToMod.rsToBin. P_Geti, P_NewImg and P_FileNO exist
 * to serve that flow.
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
using static ZaltaTro.ClTo_G;
using ZaltaTro;
using static ZaltaTro.ClTo_R;


namespace GARRAVEXLibrary
{
	public class GARRAVEX_Public : GARRAVEX_UserConn
	{
		/// <summary>
		/// 构造函数。
		/// </summary>
		public GARRAVEX_Public()
		{
		}

		/// <summary>
		/// 得到公共档案夹
		/// </summary>
		/// <returns></returns>
		public DataTable P_GetOrgCatalog()
		{
			DataTable dt = new DataTable();
			Cls_GetOrgCategory GetOrgCategory = new Cls_GetOrgCategory();
			SqlConnection MysqlDBconnT = new SqlConnection();
			GetOrgCategory.OperationUid = this.UserUID;
			GetOrgCategory.Password = this.UserPsw;
			MysqlDBconnT = U_GetSqlDBconn();
			dt = GetOrgCategory.GetOrgCategory(ref MysqlDBconnT);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
			return dt;
		}

		/// <summary>
		/// 得到一个类别
		/// </summary>
		/// <param name="CID">类ID</param>
		/// <returns></returns>
		public DataTable P_GetCatalog(long CID)
		{
			// Returns the whole catalog table for CID; AC_AddCategory reads "Mode" from its first
			// row and F_Get_Catalog_Columns_Value reads any column.
			Cls_GetCatalog GetCatalog = new Cls_GetCatalog();
			DataTable dt = new DataTable();
			SqlConnection MysqlDBconnT = new SqlConnection();
			GetCatalog.OperationUid = this.UserUID;
			GetCatalog.Password = this.UserPsw;
			GetCatalog.CID = CID;
			MysqlDBconnT = U_GetSqlDBconn();
			dt = GetCatalog.GetCatalog(ref MysqlDBconnT);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
			return dt;		

		}
		
		/// <summary>
		/// 得到当前目录指定列的值
		/// </summary>
		/// <param name="CID"></param>
		/// <param name="ColumnsName"></param>
		/// <returns></returns>
		public object F_Get_Catalog_Columns_Value(long CID,string ColumnsName)
		{
			DataTable dt = P_GetCatalog(CID);
			object v = null;
			// Gives null when the table is null or empty or lacks the column; a database NULL
			// comes back as DBNull, not null.
			if(dt != null && dt.Rows.Count > 0 && dt.Columns.Contains(ColumnsName))
            {
                    v = dt.Rows[0][ColumnsName];
			}
			return v;
		
		}
		/// <summary>
		/// 修改档案夹的指定字段值。
		/// </summary>
		/// <param name="CID"></param>
		/// <param name="Name"></param>
		/// <param name="Value"></param>
		public void P_ReFieldValue(long CID,string Name,string Value)
		{
			// Name is the field (column) name, e.g. "ZTC" or "FLH" as written by AC_AddCategory.
			Cls_ReFieldValue ReFieldValue = new Cls_ReFieldValue();
			ReFieldValue.OperationUid = this.UserUID;
			ReFieldValue.Password = this.UserPsw;
			ReFieldValue.ID = CID;
			ReFieldValue.FieldName = Name;
			ReFieldValue.FieldValue = Value;
			SqlConnection MysqlDBconnT = U_GetSqlDBconn();
			ReFieldValue.ReFieldValue(ref MysqlDBconnT);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
		}

		/// <summary>
		/// 得到路径
		/// </summary>
		/// <param name="CID"></param>
		/// <returns></returns>
		public string P_GetPath(long CID)
		{
			ZaltaTro.ClTo_G.Cls_GetAllPath GetAllPath = new ZaltaTro.ClTo_G.Cls_GetAllPath();
			SqlConnection MysqlDBconnT = new SqlConnection();
			string GetPath = string.Empty;
			GetAllPath.CID = CID;
			GetAllPath.OperationUid = this.UserUID;
			GetAllPath.Password = this.UserPsw;
			MysqlDBconnT = U_GetSqlDBconn();
			GetPath = GetAllPath.GetAllPath(MysqlDBconnT);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
			return GetPath;
		}

		/// <summary>
		/// 把HTML中的文件路径，替换成档案格式。
		/// </summary>
		/// <param name="Postil"></param>
		/// <param name="DayBookID"></param>
		/// <param name="FilesList"></param>
		/// <returns></returns>
		public string P_ReplaceImg(string Postil, long DayBookID, HttpFileCollection FilesList)
		{
			string strobj = "file://localhost/";
			Postil = Postil.Replace(strobj, "$");
			string[] sPostil = Postil.Split("$".ToCharArray());
			string path = HttpContext.Current.Request.ApplicationPath.TrimEnd('/') + "/file/";
			string html = sPostil[0];
			// New image numbers continue after the existing DayBookImg rows: with 2 stored, the
			// first replaced image is numbered 3 (i = 1 plus 2).
			long id = this.P_Geti(DayBookID);
			for (int i = 1; i < sPostil.Length; i++)
			{
				// A part with no double quote makes IndexOf return -1, and Substring then throws
				// ArgumentOutOfRangeException.
				string imgpath = sPostil[i].Substring(0, sPostil[i].IndexOf("\""));
				// The suffix is the file name's extension, or empty when the file name has none.
				string suffix = System.IO.Path.GetExtension(imgpath);
				//保存图片
				string DBImgId,sPath,strImg;
				// P_NewImg returns 0 when no upload matches the path, and the URL is still built,
				// with BID=0.
				int ImgNo = this.P_NewImg(FilesList, imgpath, DayBookID, suffix, (i + id).ToString());
				DBImgId = ImgNo.ToString();
				sPath = sPostil[i].Substring(sPostil[i].IndexOf("\""));
				// The ImgID text "DBRmtimgNo.<n>" is the same name P_NewImg stores the image
				// under; sPath keeps the closing quote and the rest of the original markup.
				strImg = path + "getImgData.aspx?dayBookID=" + DayBookID.ToString() + "&BID=" + DBImgId + "&Xtype=ReadDBImg&ImgID=DBRmtimgNo." + (i + id).ToString() + sPath;
				html += strImg;
			}
			return html;
		}
		/// <summary>
		/// 得到此日志下的图片编号。
		/// </summary>
		/// <param name="BadBookId"></param>
		/// <returns></returns>
		private int P_Geti(long BadBookId)
		{
			// Counts the rows stored for this day book in the "DayBookImg" table (CID = day book,
			// ID = 0); only the row count is used.
			Cls_GetFileContent GetFileContent = new Cls_GetFileContent();
			SqlConnection MysqlDBconnT = U_GetSqlDBconn();
			GetFileContent.CID = BadBookId;
			GetFileContent.ID = 0;
			GetFileContent.TableName = "DayBookImg";
			GetFileContent.OperationUid = base.UserUID;
			GetFileContent.Password = base.UserPsw;
			DataTable dt =GetFileContent.GetFileContent(MysqlDBconnT);
			MysqlDBconnT.Close();
			return dt.Rows.Count;

		}
		/// <summary>
		/// 保存图片。
		/// </summary>
		/// <param name="FilesList">所有文件的集合。</param>
		/// <param name="ImgPath">图片路径</param>
		/// <param name="DayBookID">日志编号</param>
		/// <param name="Suffix">文件扩展名</param>
		/// <param name="i">数字</param>
		/// <returns></returns>
		private int P_NewImg(HttpFileCollection FilesList, string ImgPath, long DayBookID, string Suffix, string i)
		{
			int ImgNo;
			// P_FileNO is recomputed on each use; a negative result means no non-empty upload has
			// this file name.
			if (this.P_FileNO(FilesList, ImgPath) < 0)
			{
				return 0;
			}
			SqlConnection MysqlDBconnT = new SqlConnection();
			MysqlDBconnT = base.U_GetSqlDBconn();
			// Rewinding makes the upload be read from its start, even if its stream was read
			// before.
			FilesList[this.P_FileNO(FilesList, ImgPath)].InputStream.Position = 0;
			// Stored as "DAYBOOKIMG" data for this day book, under the same "DBRmtimgNo." name
			// that P_ReplaceImg puts in the URL.
			ImgNo = ZaltaTro.ClToMod.rsToBin(FilesList[this.P_FileNO(FilesList, ImgPath)].InputStream, DayBookID, base.UserUID, Suffix, "DAYBOOKIMG", MysqlDBconnT, "DBRmtimgNo." + i, 0);
			MysqlDBconnT.Close();
			MysqlDBconnT = null;
			return ImgNo;
		}

		/// <summary>
		/// 得到流的编号。
		/// </summary>
		/// <param name="FilesList"></param>
		/// <param name="ImgPath"></param>
		/// <returns></returns>
		private int P_FileNO(HttpFileCollection FilesList, string ImgPath)
		{
			// Finds the first non-empty upload whose client file name equals the path; with no
			// match it gives -1.
			int i = -1;
			for (int j = 0; j < FilesList.Count; j++)
			{
				if (ImgPath == FilesList[j].FileName && FilesList[j].InputStream.Length > 0)
				{
					return j;
				}
			}
			return i;

		}

		/// <summary>
		/// 传入用户名得到UID（有多个用户名时，返回第一条数据的UID）
		/// </summary>
		/// <param name="UserName"></param>
		/// <returns></returns>
		public int P_CTo_UID(string UserName)
		{
			Cls_GetUsers c = new Cls_GetUsers(); 
			c.OperationUid = this.UserUID; 
			c.Password = this.UserPsw; 
			c.Name = UserName; 
			System.Data.SqlClient.SqlConnection Mysqlconn = this.U_GetSqlDBconn(); 
			System.Data.DataTable dt = c.GetUsers(ref Mysqlconn); 
			Mysqlconn.Close(); 
			Mysqlconn = null; 
			// The first matching row wins; 0 is returned when no user row is found.
			if (dt.Rows.Count > 0) 
			{ 
				return Convert.ToInt32(dt.Rows[0]["UID"]); 
			}
			return 0;				
		}	

		/// <summary>
		/// 传入用户名得到此对象的完整英文名（有多个用户名时，返回第一条数据的UID）
		/// 例如：传入 xz,返回的是XZ\2005\01
		/// </summary>
		/// <param name="UserName">缩写中的中文名</param>
		/// <returns></returns>
		public string P_CTo_EName(string UserName)
		{
			Cls_GetUsers c = new Cls_GetUsers(); 
			c.OperationUid = this.UserUID; 
			c.Password = this.UserPsw; 
			c.Name = UserName; 
			System.Data.SqlClient.SqlConnection Mysqlconn = this.U_GetSqlDBconn(); 
			System.Data.DataTable dt = new System.Data.DataTable(); 
			dt = c.GetUsers(ref Mysqlconn); 
			Mysqlconn.Close(); 
			Mysqlconn = null; 
			if (dt.Rows.Count > 0) 
			{ 
				// The value is cast directly, so a database NULL in "Name" would throw
				// InvalidCastException.
				return (string)dt.Rows[0]["Name"]; 
			}
			return "";				
		}	

		/// <summary>
		/// 传入UID得到用户名中的人名
		/// </summary>
		/// <param name="UID"></param>
		/// <returns></returns>
		public string P_CTo_CName(int UID)
		{
			Cls_GetUserName c = new Cls_GetUserName(); 
			// The query runs as the UID passed in, not the session user, and no password is set.
			c.OperationUid = UID; 
			System.Data.SqlClient.SqlConnection Mysqlconn = this.U_GetSqlDBconn(); 
			c.GetUserName(ref Mysqlconn); 
			Mysqlconn.Close(); 
			Mysqlconn = null; 
			// Keeps everything after the first backslash: "A\B\C" gives "B\C". With no backslash,
			// IndexOf is -1 and the whole name is returned. U_Get_CName instead cuts at the last
			// backslash.
			return c.UserCName.Substring(c.UserCName.IndexOf("\\")+1, c.UserCName.Length - c.UserCName.IndexOf("\\")-1); 			
		}	
	}
}
