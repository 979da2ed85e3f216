/*
 * Loads one user's details into an update object and sends the edited object back. The UID
 * constructor fills UUser from the first row returned for that user; callers change fields through
 * UDU_UpdateUser and then call UDU_Update, which adds the operator's credentials before saving.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_U;

namespace GARRAVEXLibrary
{
	public class GARRAVEX_UpDateUser: GARRAVEX_Public
	{
		public GARRAVEX_UpDateUser()
		{
		}

		public GARRAVEX_UpDateUser(int UID)
		{
			UUser= new Cls_UpdateUser();

			Cls_GetUsers G_User = new Cls_GetUsers();
			// The UID goes in Mode with an empty Name; the first row is read unguarded, so no
			// match makes Rows[0] throw.
			G_User.Mode = UID;
			G_User.Name = "";

			G_User.OperationUid = UserUID;
			G_User.Password = UserPsw;

			SqlConnection cn = U_GetSqlDBconn();
			DataTable dt_User = G_User.GetUsers(ref cn);
			cn.Close(); cn = null;

			UUser.Address = dt_User.Rows[0]["Address"].ToString();
			UUser.CName = dt_User.Rows[0]["CName"].ToString();
			UUser.Description = dt_User.Rows[0]["Description"].ToString();
			UUser.Email = dt_User.Rows[0]["Email"].ToString();
			UUser.MailBox = dt_User.Rows[0]["MailBox"].ToString();
			UUser.Name = dt_User.Rows[0]["Name"].ToString();

			if (dt_User.Rows[0]["RightID"].ToString()!="") { UUser.Pw = Convert.ToInt16(dt_User.Rows[0]["RightID"].ToString());}

			UUser.Tel = dt_User.Rows[0]["Tel"].ToString();
			UUser.Uid = UID;
			// A fixed asterisk string fills the password field in place of the stored one.
			UUser.UserPassword = "**********";
			UUser.Zip = dt_User.Rows[0]["Zip"].ToString();
			dt_User = null;

		}


		Cls_UpdateUser UUser= new Cls_UpdateUser();

		public Cls_UpdateUser UDU_UpdateUser
		{
			get { return UUser; }
			set { UUser = value; }
		}



		public void UDU_Update()
		{
            SqlConnection cn = U_GetSqlDBconn();
            UUser.OperationUid = UserUID;
            UUser.Password = UserPsw;
            UUser.UpdateUser(ref cn);
            cn.Close(); cn = null;
		}

	}
}
