/*
 * Creates catalog entries under a folder and stores their content. Callers set fields through the
 * write-only properties, which forward into the shared Cls_AddFile, and then call a WriteFile or
 * NewFile method. Most of these first run Add_Catalog, which copies values from the target folder,
 * fills defaults, inserts the entry and updates field references; only then are the bytes for the
 * new ID written through rsToBin. Every database step opens its own connection from GetSqlDBconn
 * and closes it afterwards. WriteFile_Ext and NewFile_Html(long, string) instead attach content to
 * an entry that already exists.
 */
namespace GARRAVEX.Catalog
{
	using System;
	#region << 使用 >>

	using System.Data;
	using System.Data.SqlClient;
	using System.IO;
	using static ZaltaTro.ClTo_A;
	using static ZaltaTro.ClTo_U;

	#endregion

	// 完成编目操作。
	// 在文件柜中的操作全部是通过“编目操作类”处理的。

	public class AddFile:CatalogBase{

		/// <summary>
		/// Shared state for the entry being built: every property setter and Add_Catalog read and
		/// write this instance, so values set on one AddFile object stay in place across its later
		/// calls.
		/// </summary>
		private Cls_AddFile AddFile_Cat = new Cls_AddFile();
		public Cls_AddFile Catalog{
			get{return AddFile_Cat;}
			set{AddFile_Cat = value;}
			}
		
		public string Cat_Subject{set{AddFile_Cat.Subject		= value;}}
		public string Cat_Suffix{set{AddFile_Cat.Suffix		= value;}}
		
		public long Cat_ToFolderID	{set{AddFile_Cat.ToFolderID		= value;}}

		// The form 106 (3Hmisaffiche) calls: a new file under the folder given, its fields, then WriteFile.
		public AddFile(){}
		public AddFile(long ToFolderID){AddFile_Cat.ToFolderID = ToFolderID;}
		public string Subject{set{AddFile_Cat.Subject = value;}}
		public string Tag{set{AddFile_Cat.Tag = value;}}
		/// <summary>
		/// Stored as text in yyyy-MM-dd form, so the time of day is dropped.
		/// </summary>
		public DateTime FileDate{set{AddFile_Cat.FileDate = value.ToString("yyyy-MM-dd");}}
		public string Author{set{AddFile_Cat.Author = value;}}
		public string Description{set{AddFile_Cat.Description = value;}}
		/// <summary>
		/// Narrowed to short. A value of 0 leaves Add_Catalog to take the level from the folder or
		/// fall back to its default.
		/// </summary>
		public int MjID{set{AddFile_Cat.MjID = (short)value;}}
		public string Emergency{set{AddFile_Cat.Emergency = value;}}
		public long WriteFile(System.Web.HttpPostedFile File){return NewFile_InputFile(File);}
		public long WriteFile(string Str, string Suffix){AddFile_Cat.Suffix = Suffix; return NewFile(Str);}
		// The form 080 (the online consulting's message) calls: the folder, then the text with the pictures it names.
		public long ToFolderID{set{AddFile_Cat.ToFolderID = value;}}
		public long WriteFile(string Str, string Suffix, System.Web.HttpFileCollection Files){AddFile_Cat.Suffix = Suffix; return NewFile_Html(Str, Files);}

		/// <summary>
		/// Order matters: GetPre runs first so the folder's values fill BGQX and MjID before the
		/// defaults, which only replace fields still at 0 or null. For example, with no MjID set
		/// and a folder MjId of 2 the entry gets 2; only when both are 0 does it get 5. The new ID
		/// comes from the first row of the insert's result, and it goes with the folder ID to
		/// AF_UpdateOtherFieldRefers before being returned.
		/// </summary>
		public long Add_Catalog()
		{
			GetPre();
			if (AddFile_Cat.Emergency == null) AddFile_Cat.Emergency = "普通";
			if (AddFile_Cat.MjID == 0) AddFile_Cat.MjID = 5;
			if (AddFile_Cat.FileDate == null) AddFile_Cat.FileDate = DateTime.Now.ToShortDateString();
			if (AddFile_Cat.BGQX == 0)AddFile_Cat.BGQX = 1;
			if (AddFile_Cat.State == 0 ) AddFile_Cat.State = 3;
			if (AddFile_Cat.Pages == 0) AddFile_Cat.Pages = 1;
			if (AddFile_Cat.Quantity == 0) AddFile_Cat.Quantity = 1;
			AddFile_Cat.Operation = "新建";

			AddFile_Cat.OperationUid = this.UserUID;
			AddFile_Cat.Password = this.UserPsw;
			SqlConnection SqlConn = this.GetSqlDBconn();
			DataTable dt = AddFile_Cat.AddFile(ref SqlConn);
			SqlConn.Close();SqlConn = null;
			AF_UpdateOtherFieldRefers(AddFile_Cat.ToFolderID,Convert.ToInt64(dt.Rows[0]["ID"]));
			return Convert.ToInt64(dt.Rows[0]["ID"]);
		}
		/// <summary>
		/// Passes the parent folder as FromCID and the new entry as CID, with this object's server
		/// and database names as the source, and runs the update on its own connection.
		/// </summary>
		private void AF_UpdateOtherFieldRefers(long PID,long CID){
			Cls_UpdateOtherFieldRefers _UpdateOtherFieldRefers = new Cls_UpdateOtherFieldRefers();
			SqlConnection SqlConn = this.GetSqlDBconn();
			_UpdateOtherFieldRefers.OperationUid = this.UserUID;
			_UpdateOtherFieldRefers.Password = this.UserPsw;
			_UpdateOtherFieldRefers.FromDatabaseName = this.SerDBName;
			_UpdateOtherFieldRefers.FromServerName = this.SerSVName;
			_UpdateOtherFieldRefers.CID  = CID;
			_UpdateOtherFieldRefers.FromCID = PID;

			_UpdateOtherFieldRefers.UpdateOtherFieldRefers(ref SqlConn);
			SqlConn.Close();SqlConn = null;
		}
		/// <summary>
		/// Reads the target folder's row, which must exist because row 0 is read without a check.
		/// Kind and Mode are always copied. BGQX, QZH and ArchiveNO are copied only when the
		/// folder's value is not empty, and MjId only when the caller has not set one.
		/// </summary>
		private void GetPre(){
			DataTable dt = GetCatalog(AddFile_Cat.ToFolderID);
			AddFile_Cat.Kind = Convert.ToInt16(dt.Rows[0]["Kind"]);
			AddFile_Cat.Mode = Convert.ToInt16(dt.Rows[0]["Mode"]);
			if (dt.Rows[0]["BGQX"].ToString() != string.Empty) AddFile_Cat.BGQX = Convert.ToInt16(dt.Rows[0]["BGQX"]);
			if (dt.Rows[0]["QZH"].ToString() != string.Empty) AddFile_Cat.QZH = dt.Rows[0]["QZH"].ToString();
			if (dt.Rows[0]["ArchiveNO"].ToString() != string.Empty) AddFile_Cat.ArchiveNO = dt.Rows[0]["ArchiveNO"].ToString();
			if (AddFile_Cat.MjID == 0) AddFile_Cat.MjID = Convert.ToInt16(dt.Rows[0]["MjId"]);
		}
		/// <summary>
		/// The entry is created first because ReplaceStrImg needs the new ID along with the
		/// uploaded files. The rewritten text is then encoded as GB2312 and stored as the .htm
		/// content of that ID.
		/// </summary>
		public long NewFile_Html(string Str,System.Web.HttpFileCollection Files)
		{
			long nID = Add_Catalog();
#region Html图片替换
			GARRAVEX.Html.ReplaceImg r = new GARRAVEX.Html.ReplaceImg();
			string Tstr = r.ReplaceStrImg(Str,nID,Files);
#endregion
			byte[] bytes=System.Text.Encoding.GetEncoding("gb2312").GetBytes(Tstr);
		
			SqlConnection SqlConn = this.GetSqlDBconn();
			ZaltaTro.ClToMod.rsToBin(ref bytes,nID,this.UserUID,".htm","files",SqlConn,string.Empty,0);
			SqlConn.Close();
			SqlConn=null;
			return nID;
		}


		/// <summary>
		/// Stores the text under the suffix already set on Catalog, so callers set Suffix first, as
		/// WriteFile(string, string) does.
		/// </summary>
		public long NewFile(string Str)
		{
			long nID = Add_Catalog();
		
			byte[] bytes=System.Text.Encoding.GetEncoding("gb2312").GetBytes(Str);
		
			SqlConnection SqlConn = this.GetSqlDBconn();
			ZaltaTro.ClToMod.rsToBin(ref bytes,nID,this.UserUID,this.Catalog.Suffix,"files",SqlConn,string.Empty,0);
			SqlConn.Close();
			SqlConn=null;
			return nID;
		}


		/// <summary>
		/// Unlike the overload above, this creates no entry: it stores BodyStr as the .htm content
		/// of the given existing ID and returns that same ID.
		/// </summary>
		public long NewFile_Html(long nID,string BodyStr)
		{
			byte[] bytes=System.Text.Encoding.GetEncoding("gb2312").GetBytes(BodyStr);
		
			SqlConnection SqlConn = this.GetSqlDBconn();
			ZaltaTro.ClToMod.rsToBin(ref bytes,nID,this.UserUID,".htm","files",SqlConn,string.Empty,0);
			SqlConn.Close();
			SqlConn=null;
			return nID;
		}
		public long NewFile_Txt(string Str)
		{
			long nID = Add_Catalog();
			byte[] bytes=System.Text.Encoding.GetEncoding("gb2312").GetBytes(Str);
			
			SqlConnection SqlConn = this.GetSqlDBconn();
			ZaltaTro.ClToMod.rsToBin(ref bytes,nID,this.UserUID,".txt","files",SqlConn,string.Empty,0);
			SqlConn.Close();
			SqlConn=null;
			return nID;
		}

		public long NewFile_InputFile(System.Web.HttpPostedFile File)
		{
			// The subject falls back to the upload's name without its extension only when the
			// subject is exactly an empty string. The extension runs from the last dot, so
			// "report.final.doc" gives ".doc", and a name with no dot gives an empty extension.
			// The upload stream is then written directly.
			if (AddFile_Cat.Subject == string.Empty)
				AddFile_Cat.Subject = Path.GetFileNameWithoutExtension(File.FileName);
			long nID = Add_Catalog();
			int dotIndex = File.FileName.LastIndexOf(".");
			string strExt = dotIndex >= 0 ? File.FileName.Substring(dotIndex) : string.Empty;

			SqlConnection SqlConn = this.GetSqlDBconn();
			ZaltaTro.ClToMod.rsToBin(File.InputStream,nID,this.UserUID,strExt,"files",SqlConn,string.Empty,0);
			SqlConn.Close();
			SqlConn=null;
			return nID;
		}
		// The form 185 (the Internet mailbox's 移动/复制) calls: a mail's attachment (its name and bytes) added to entry CID.
		public void WriteFile_Ext(long CID, string FileName, byte[] Bytes, int Index)
		{
			// Adds an extension row to the existing entry CID, with subject and suffix split from
			// the file name and Size set from the byte count. The bytes are then written to a
			// target named after the row's Sequence: a Sequence of 3 gives "Files_Ext,3".
			Cls_AddFile_Ext Ext = new Cls_AddFile_Ext { CID = CID, Subject = Path.GetFileNameWithoutExtension(FileName), Suffix = Path.GetExtension(FileName),
				FileDate = DateTime.Now.ToShortDateString(), Size = Bytes.Length, OperationUid = this.UserUID, Password = this.UserPsw };
			SqlConnection SqlConn = this.GetSqlDBconn();
			DataTable dt = Ext.AddFile_Ext(ref SqlConn);
			ZaltaTro.ClToMod.rsToBin(ref Bytes, CID, this.UserUID, Ext.Suffix, "Files_Ext," + dt.Rows[0]["Sequence"], SqlConn, string.Empty, 0);
			SqlConn.Close();
		}
		/// <summary>
		/// Same flow as NewFile, but the content is copied from a stream and Catalog.Suffix is the
		/// extension.
		/// </summary>
		public long NewFile_Stream(Stream stream)
		{	
			long nID = Add_Catalog();
			SqlConnection SqlConn = this.GetSqlDBconn();
			ZaltaTro.ClToMod.rsToBin(stream,nID,this.UserUID,this.Catalog.Suffix,"files",SqlConn,string.Empty,0);
			SqlConn.Close();
			SqlConn=null;
			return nID;
		}
		
	}
}
