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
	/// 链接编码库中的编目部分
	/// </summary>
	public class GARRAVEX_Archive : GARRAVEX_Public
	{
		#region 案卷处理
		/// <summary>
		/// 调整案卷
		/// </summary>
		/// <param name="FromArchiveNO">调整前的案卷Id</param>
		/// <param name="ToArchiveNO">调整后的案卷Id</param>
		public void A_UpdateArchiveNO(string FromArchiveNO, string ToArchiveNO)
		{
			Cls_UpdateArchiveNO ArchiveNO_Update = new Cls_UpdateArchiveNO();
			ArchiveNO_Update.OperationUid = UserUID;
			ArchiveNO_Update.Password = UserPsw;
			ArchiveNO_Update.FromArchiveNO = FromArchiveNO;
			ArchiveNO_Update.ToArchiveNO = ToArchiveNO;
			SqlConnection con = U_GetSqlDBconn();
			ArchiveNO_Update.UpdateArchiveNO(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		#endregion


		#region 编目编排的通用方法
		/// <summary>
		/// 修改题名表档案Mode
		/// </summary>
		/// <param name="CID">题名表档案</param>
		/// <param name="Mode">Mode原值</param>
		/// <param name="Suff_GD">案卷编号前缀</param>
		/// <param name="Ws_JH">文书卷号</param>
		/// <param name="LJFS_JH">立卷方式</param>
		/// <param name="BHFS_JH">编卷方式</param>
		private void A_UpdateMode(long CID,short Mode, string Suff_GD, string Ws_JH, string LJFS_JH, string BHFS_JH)
		{
			Cls_UpdateMode Mode_Update = new Cls_UpdateMode();
			Mode_Update.OperationUid = UserUID;
			Mode_Update.Password = UserPsw;
			Mode_Update.CID = CID;
			Mode_Update.Mode = Mode;
			Mode_Update.Suff_GD = Suff_GD;
			Mode_Update.Ws_JH = Ws_JH;
			Mode_Update.LJFS_JH = LJFS_JH;
			Mode_Update.BHFS_JH = BHFS_JH;
			SqlConnection con = U_GetSqlDBconn();
			Mode_Update.UpdateMode(ref con);
			con.Close(); //关闭数据库连接
			con = null;
		}
		/// <summary>
		/// 取消编目编排固定
		/// </summary>
		/// <param name="CID"></param>
		public void A_Register_Cancel(long CID)
		{
			// Modes 50 and 51 pass no numbering values, so only the mode changes for this CID.
			A_UpdateMode(CID, 50, null, null, null, null);
		}
		/// <summary>
		/// 编目编排固定
		/// </summary>
		/// <param name="CID"></param>
		public void A_Register_ArchiveNo(long CID)
		{
			A_UpdateMode(CID, 51, null, null, null, null);
		}
		#endregion

		#region 光电编码
		/// <summary>
		/// 光电编码
		/// </summary>
		/// <param name="CID"></param>
		/// <param name="Suff_GD"></param>
		/// <param name="Ws_JH"></param>
		/// <param name="LJFS_JH"></param>
		/// <param name="C1"></param>
		/// <param name="C2"></param>
		/// <param name="C3"></param>
		public void A_GDBH(long CID,string Suff_GD, string Ws_JH, string LJFS_JH, bool C1,bool C2,bool C3)
		{
			string BHFS_JH = string.Empty;
			// C2 takes precedence over C3; with neither set, the binding mode is left as an empty
			// string.
			if (C2)
			{
				BHFS_JH = "1";
			}
			else if (C3)
			{
				BHFS_JH = "2";
			}
			//判断是否修改
			short Mode;
			// A revision (mode 60) always clears the prefix whatever the caller passed; otherwise
			// mode 55 keeps it.
			if (C1)//修改，如果修改就需要案卷编号前缀为空
			{
				Suff_GD = string.Empty;
				Mode = 60;
			}
			else
			{
				Mode = 55;
			}
			A_UpdateMode(CID, Mode, Suff_GD, Ws_JH, LJFS_JH, BHFS_JH);
		}

		#endregion
	}
}
