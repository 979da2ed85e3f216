/*
 * Adds an extension record to an existing catalog entry. The write-only properties fill a private
 * Cls_AddFile_Ext. Add_Ext_Catalog then supplies the user's credentials and today's date when none
 * is set, runs the insert on a fresh connection, and returns the ID from the first result row.
 */
namespace GARRAVEX.Catalog
{
	using System;

	#region << 使用 >>

	using System.Data;
	using System.Data.SqlClient;
	using static ZaltaTro.ClTo_A;

	#endregion	
	/// <summary>
	/// 新建卷宗（目录）
	/// </summary>
	public class AddExt:CatalogBase{

		private Cls_AddFile_Ext AddFile_Cat = new Cls_AddFile_Ext();
		
		public string Cat_Subject{set{AddFile_Cat.Subject		= value;}}
		public string Cat_Suffix{set{AddFile_Cat.Suffix		= value;}}
		

		public long Cat_CID	{set{AddFile_Cat.CID		= value;}}

		public long Add_Ext_Catalog()
		{
			if (AddFile_Cat.FileDate == string.Empty) AddFile_Cat.FileDate = DateTime.Now.ToShortDateString();
			AddFile_Cat.OperationUid = this.UserUID;
			AddFile_Cat.Password = this.UserPsw;
			SqlConnection SqlConn = this.GetSqlDBconn();
			DataTable dt = AddFile_Cat.AddFile_Ext(ref SqlConn);
			long nID = Convert.ToInt64(dt.Rows[0]["ID"]);
			SqlConn.Close();
			SqlConn = null;
			return nID;
		}

	}
}
