/*
 * Runs copy, cut, paste, print and delete actions on catalog entries named by the request's PID,
 * ACT, SV, DB and comma-separated CIDS values. Copy and cut save the source server, database and
 * id list in session, and paste reads them back to copy or move each id under PID. Paste does
 * nothing unless a copy or cut has run earlier in the same session.
 */
namespace EC.File.Page
{
	using System;
	using System.ComponentModel;
	using System.Data.SqlClient;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.HtmlControls;
	using System.Web.UI.WebControls;
	
	using GARRAVEX.Catalog;
	/// <summary>
	/// Summary description for File_edit.
	/// </summary>
	public partial class File_edit : System.Web.UI.Page
	{
		protected string SV = "";
		protected string DB = "";
		protected string SVn = "";
		protected string DBn = "";
		protected string srcSV = "";
		protected string srcDB = "";
		protected string Act = "";
		protected string editAct = "";
		protected string clipBoard = "";
		protected string PID = "";
		protected string CIDs="";
		protected string[] ArrayCID;
		protected string[] srcCIDs;
		protected string delType = "";

		protected ClsPub clpub;
		protected System.Data.SqlClient.SqlConnection dbcon;

		private void Page_Load(object sender, System.EventArgs e)
		{
			//接收參數
			PID = Request["PID"];
			Act = Request["ACT"];
			SV = Request["SV"];
			DB = Request["DB"];
			CIDs=Request["CIDS"];
			SVn = ClsPub.curSV;
			DBn = ClsPub.curDB;	
			// CIDS is split before the switch, so every action expects it.
			ArrayCID = CIDs.Split(',');
			clpub = new ClsPub();
			
			switch (Act)
			{
				case "copy":
				{
					// Only the first id goes into the clipboard text, e.g. SV "A", DB "B", CIDS
					// "5,8" gives "COPY,[A],[B],5,". The full list is kept under ArrayCID.
					Session["clipBoard"] = "COPY,[" + SV + "],[" + DB + "]," + ArrayCID[0]+",";
					Session["ArrayCID"] = ArrayCID;
					Session["editAct"] = "COPY";
					Session["srcSV"] = SV;
					Session["srcDB"] = DB;
					break;
				}
				case "cut":
				{
					// Same layout as copy with ",9," appended, e.g. "CUT,[A],[B],5,9,".
					Session["clipBoard"] = "CUT,[" + SV + "],[" + DB + "]," + ArrayCID[0]+",9,";
					Session["ArrayCID"] = ArrayCID;
					Session["editAct"] = "CUT";
					Session["srcSV"] = SV;
					Session["srcDB"] = DB;
					break;
				}
				case "print":
				{
					Session["printCID"] = ArrayCID;					
					break;
				}
				case "paste":
				{
					if (Session["editAct"] == null)
						break;
					editAct = Session["editAct"].ToString();
					srcSV = Session["srcSV"].ToString();
					srcDB = Session["srcDB"].ToString();
					srcCIDs = (string[])Session["ArrayCID"];
					dbcon = clpub.cnQuatatix;
					

					if (editAct == "COPY")
					{
						GARRAVEX.DbFun.DrEdit DrEdit = new GARRAVEX.DbFun.DrEdit();
						for (int i = 0; i < srcCIDs.Length; i++)
						{
							// Ids are processed last to first, so CIDS "3,7" copies 7, then 3.
							DrEdit.CopyDrCatalog(srcSV, srcDB, Convert.ToInt64(srcCIDs[srcCIDs.Length - i-1]), Convert.ToInt64(PID));
						}
						dbcon.Close();
					}
					if (editAct == "CUT")
					{
						GARRAVEX.DbFun.DrEdit DrEdit = new GARRAVEX.DbFun.DrEdit();
						for (int i = 0; i < srcCIDs.Length; i++)
						{
							DrEdit.MoveDrCatalog(srcSV, srcDB, Convert.ToInt64(srcCIDs[srcCIDs.Length - i-1]), Convert.ToInt64(PID));
						}
						dbcon.Close();
						// The session is cleared after a move, so a repeated paste cannot move the
						// same ids twice. After a copy the session is kept, so it can be pasted
						// again.
						Session["editAct"] = null;
						Session["ArrayCID"] = null;
						Session["srcSV"] = null;
						Session["srcDB"] = null;
						Session["clipBoard"] = null;
					}
					break;

				}
				case "delete":
				{	
					long l_PID; 
					
					l_PID = long.Parse(PID);			
					
					// A PID of -2 deletes a server and -1 deletes a database. Zero or above
					// deletes each listed catalog id.
					if (l_PID == -2)
					{	
						dbcon = clpub.Getcn(SVn,DBn);
						clpub.delServer(dbcon,SV);
						ClsPub.ActionKey = "DeleteSV";
					}   
					if (l_PID == -1)
					{  
						dbcon = clpub.Getcn(SVn,DBn);
						clpub.delDatabase(dbcon,SV,DB);
						ClsPub.ActionKey = "DeleteDB";
					}
					else if(l_PID >=0)
					{
						dbcon = clpub.cnQuatatix;
						foreach (string CID in ArrayCID)
						{
							GARRAVEX.DbFun.DrEdit DrEdit = new GARRAVEX.DbFun.DrEdit();
							DrEdit.DrDelCatalog(Convert.ToInt64(CID));
							ClsPub.ActionKey = "DeleteID";
						}
					}
					// No branch opens a connection when PID is below -2, so dbcon stays null.
					if (dbcon != null)
					{
						dbcon.Close();
					}
					// Only a positive parent is resequenced after its children are deleted. PID 0
					// is skipped.
					if (l_PID > 0)
					{
						AutoTier autotier = new AutoTier();
						autotier.AutoTier_Sequence(l_PID, "Tier_Sequence", true, string.Empty, true);
					}					
					break;
				}
				default:
				{
					break;
				}

			}
		}


		#region Web Form Designer generated code
		/// <summary>
		/// InitializeComponent attaches Page_Load before base.OnInit runs.
		/// </summary>
		override protected void OnInit(EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Load += new System.EventHandler(this.Page_Load);

		}
		#endregion
	}
}
