/*
 * Builds a printable routing sheet for one document: header labels come from its catalog row and
 * path, then one table row is added per recipient of the chosen batch. The first firstRows
 * recipients go into the designer table sTab, and later ones go into new tables of pageRows rows
 * each, every table forcing a print page break. The footer rows are paginated as if they were two
 * more recipients. The row counts are read back from the posted Pkfcon and Pkrowt values, so a
 * postback with new numbers reflows the pages. Every lookup shares one SqlConnection, which is
 * closed at the end of Page_Load.
 */
using System;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using System.Web.Mail;
using System.Text;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlClient;
using System.Data.Sql;

using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClToMod;

public class MailViewRpt2 : System.Web.UI.Page, IRequiresSessionState
{
	/// <summary>
	/// Posts the first-page row count back to Page_Load.
	/// </summary>
	protected System.Web.UI.HtmlControls.HtmlInputHidden PkFcon;
	/// <summary>
	/// Posts the rows-per-later-page count back to Page_Load.
	/// </summary>
	protected System.Web.UI.HtmlControls.HtmlInputText PkRowt;
	protected System.Web.UI.HtmlControls.HtmlForm frmrpt;
	protected System.Web.UI.WebControls.Label Labfileno;
	protected System.Web.UI.WebControls.Label LabFileDate1;
	protected System.Web.UI.WebControls.Label LabTag;
	protected System.Web.UI.WebControls.Label LabMj;
	protected System.Web.UI.WebControls.Label LabEmergency;
	protected System.Web.UI.WebControls.Label LabPages;
	protected System.Web.UI.WebControls.Label LabSubject;
	protected System.Web.UI.WebControls.Label LabFileDate2;
	protected System.Web.UI.WebControls.Label LabPath;
	/// <summary>
	/// The footer rows are moved from the designer markup into whichever table is current when the
	/// footer is placed.
	/// </summary>
	protected System.Web.UI.HtmlControls.HtmlTableRow endRow1;
	protected System.Web.UI.HtmlControls.HtmlTableRow endRow2;
	protected System.Web.UI.HtmlControls.HtmlTableRow endRow3;
	protected System.Web.UI.HtmlControls.HtmlTable sTab;
	protected System.Web.UI.WebControls.Label LabFileDate3;
	protected System.Web.UI.HtmlControls.HtmlTable endTab;
	/// <summary>
	/// Container that receives each extra page table and finally endTab.
	/// </summary>
	protected System.Web.UI.HtmlControls.HtmlGenericControl mBody;

	private void Page_Load(object sender, System.EventArgs e)
	{
		int mBID=0;
		int mCID=0;
		// These defaults give six recipient rows on the first page and eight on each later page,
		// unless posted values override them.
		short firstRows=6;
		short pageRows=8;
		if(!string.IsNullOrEmpty(Request.QueryString["CID"])) mCID=Int32.Parse(Request.QueryString["CID"]);
		mBID=Conversions.ToInteger(Request.QueryString["BID"]);
		if(!string.IsNullOrEmpty(Request.Form["Pkfcon"])) firstRows=Int16.Parse(Request.Form["Pkfcon"]);
		if(!string.IsNullOrEmpty(Request.Form["Pkrowt"]))
		{
			pageRows=Int16.Parse(Request.Form["Pkrowt"]);
			// A zero divisor would throw in the modulo below, so zero is raised to one.
			if(pageRows==0) pageRows=1;
		}
		PkRowt.Value=pageRows.ToString();

		ClsPub cls=new ClsPub();
		SqlConnection cn=cls.cnQuatatix;
		DataTable dt=null;
		cls.Gca.CID =mCID;
		//得到公文标题
		DataTable fileTab=cls.Gca.GetCatalog(ref cn);
		// Only the first catalog row is used.
		DataRow fRow=fileTab.Rows[0];
		LabFileDate1.Text=Strings.FormatDateTime(Convert.ToDateTime(fRow["FileDate"]),DateFormat.ShortDate);
		LabFileDate2.Text=LabFileDate1.Text;
		// Nullable columns fall back to an empty string, and each value is HTML-encoded before it
		// is placed in a label.
		Labfileno.Text=HttpUtility.HtmlEncode(Convert.ToString(Interaction.IIf(Convert.IsDBNull(fRow["fileno"]),"",fRow["fileno"])));
		LabTag.Text=HttpUtility.HtmlEncode(Convert.ToString(Interaction.IIf(Convert.IsDBNull(fRow["Tag"]),"",fRow["Tag"])));
		LabMj.Text=HttpUtility.HtmlEncode(Convert.ToString(Interaction.IIf(Convert.IsDBNull(fRow["Mj"]),"",fRow["Mj"])));
		LabEmergency.Text=HttpUtility.HtmlEncode(Convert.ToString(Interaction.IIf(Convert.IsDBNull(fRow["Emergency"]),"",fRow["Emergency"])));
		LabPages.Text=HttpUtility.HtmlEncode(Convert.ToString(Interaction.IIf(Convert.IsDBNull(fRow["Pages"]),"",fRow["Pages"])));
		LabSubject.Text=HttpUtility.HtmlEncode(Convert.ToString(fRow["Subject"]));
		fRow=null;
		Cls_GetPath clsp=new Cls_GetPath();
		clsp.CID =mCID;
		LabPath.Text=clsp.GetPath(ref cn);
		LabFileDate3.Text=DateTime.Now.ToLongDateString();	
		fileTab.Dispose();

		// tab starts as the designer table, so rows before the first break land in sTab.
		HtmlTable tab=sTab;
		Cls_GetMailTo cThis=new Cls_GetMailTo();
		Cls_GetUsers cu=new Cls_GetUsers();
		Cls_GetDayBookFile cf=new Cls_GetDayBookFile();
		cThis.CID =mCID;
		cf.CID =mCID;
		cThis.Batch=(short)mBID;
		fileTab=cThis.GetMailTo(ref cn);
		short i;
		for(i=0;i<=fileTab.Rows.Count -1;i++)
		{
			// With firstRows 6 and pageRows 8, a new table starts at i 6, 14, 22 and so on. C#
			// remainders keep the sign of the dividend, so a break also fires before firstRows
			// when i-firstRows is a negative multiple of pageRows: with firstRows 10 and pageRows
			// 4, breaks occur at i 2 and 6.
			if((short)((i-firstRows)% pageRows)==0)
			{
				tab=new HtmlTable();
				mBody.Controls.Add(tab);	
				tab.Attributes.Add("class","TAB");
				tab.Attributes.Add("borderColorDark","#222222");
				tab.Style.Add("PAGE-BREAK-AFTER","always");
				tab.CellPadding=0;
				tab.CellSpacing=0;
				tab.Border=1;
				tab.Width =Convert.ToString(640);
				tab.Align="center";
			}
			DataRow row=fileTab.Rows[i];
			HtmlTableRow r = new HtmlTableRow();
			tab.Rows.Add(r);
			HtmlTableCell tc = new HtmlTableCell();
			tc.ColSpan=7;
			tc.Width="80%";
			tc.Height=Convert.ToString(115);
			r.Cells.Add(tc);
			// Without a day-book entry, the cell shows a red not-handled mark while ProcessState
			// is below 2, and a blank otherwise.
			if(Convert.IsDBNull(row["DayBookID"]))
			{
				if(Convert.ToInt32(row["ProcessState"]) < 2)
					tc.InnerHtml="<font color=red>未办理：</font>";
				else
					tc.InnerHtml="&nbsp;";
			}
			else
			{
				cf.DayBookID=Convert.ToInt32(row["DayBookID"]);
				tc.InnerHtml=GetConTent(cf.GetDayBookFile(ref cn));
			}

			// The recipient cell is built after the content cell but inserted at index 0, so it
			// renders on the left.
			tc = new HtmlTableCell();
			tc.Align="center";
			tc.ColSpan =2;
			tc.Width="20%";
			r.Cells.Insert(0,tc);
			
			HtmlTable tab3=new HtmlTable();
			tc.Controls.Add(tab3);
			r=new HtmlTableRow();
			tab3.Rows.Add(r);
			tc = new HtmlTableCell();
			tc.Align="center";
			r.Cells.Add(tc);
			tc.InnerHtml="<b>" + HttpUtility.HtmlEncode(Convert.ToString(row["Receiver"])) + "</b>";
	
			// dt is reused across iterations, so the previous user table is disposed before the
			// lookup by UID.
			cu.Mode =Convert.ToInt32(row["UID"]);
			if(dt!=null) dt.Dispose();
			dt=cu.GetUsers(ref cn);
			// The department and post lines are added only when those values are present.
			if(!Convert.IsDBNull(dt.Rows[0]["SZBM"]))
			{
				r=new HtmlTableRow();
				tab3.Rows.Add(r);
				tc = new HtmlTableCell();
				tc.Align="center";
				r.Cells.Add(tc);
				tc.InnerHtml=HttpUtility.HtmlEncode(Convert.ToString(dt.Rows[0]["SZBM"]));
			}
			if(!Convert.IsDBNull(dt.Rows[0]["DRZW"]))
			{
				r=new HtmlTableRow();
				tab3.Rows.Add(r);
				tc = new HtmlTableCell();
				tc.Align="center";
				r.Cells.Add(tc);
				tc.InnerHtml=HttpUtility.HtmlEncode(Convert.ToString(dt.Rows[0]["DRZW"]));
			}
	

			r=new HtmlTableRow();
			tab3.Rows.Add(r);
			tc = new HtmlTableCell();
			tc.Align="center";
			r.Cells.Add(tc);
			tc.InnerHtml="<b>" + HttpUtility.HtmlEncode(Convert.ToString(row["Process"])) + "</b>";
			if(!Convert.IsDBNull(row["Re_Time"]))
			{
				r=new HtmlTableRow();
				tab3.Rows.Add(r);
				tc = new HtmlTableCell();
				tc.Align="center";
				r.Cells.Add(tc);
				tc.InnerHtml=Convert.ToDateTime(row["Re_Time"]).ToShortDateString();
			}
			row=null;
		}
		// After the loop, i equals the recipient count. The footer is paginated as indexes i and
		// i+1, so endRow1, and then endRow2 with endRow3, can start a fresh table by the same
		// rule.
		for(short j=0;j<=1;j++)
		{
			if((short)((j+i-firstRows)% pageRows)==0)
			{
				tab=new HtmlTable();
				mBody.Controls.Add(tab);	
				tab.Attributes.Add("class","TAB");
				tab.Attributes.Add("borderColorDark","#222222");
				tab.Style.Add("PAGE-BREAK-AFTER","always");
				tab.CellPadding=0;
				tab.CellSpacing=0;
				tab.Border=1;
				tab.Width =Convert.ToString(640);
				tab.Align="center";
			}	
			if(j==0)
				tab.Rows.Add(endRow1);
			else if(j==1)
			{
				tab.Rows.Add(endRow2);
				tab.Rows.Add(endRow3);
			}
		}
		// The final table drops its break so printing ends without a trailing page break.
		tab.Style.Remove("PAGE-BREAK-AFTER");
		mBody.Controls.Add(endTab);

		// Echoes the smaller of firstRows and the recipient count; with 3 recipients and firstRows
		// 6, the field returns 3.
		PkFcon.Value=Convert.ToString(Interaction.IIf(firstRows<fileTab.Rows.Count, firstRows, fileTab.Rows.Count));
		if(fileTab!=null) fileTab.Dispose();
		if(dt!=null) dt.Dispose();
		cn.Close();
	}

	/// <summary>
	/// Decodes the ConTent bytes of the first row as GB2312 text and disposes the table. A null
	/// table, no rows or a DBNull value yield only the nbsp, which keeps the cell from rendering
	/// empty.
	/// </summary>
	private string GetConTent(DataTable daTab)
	{
		string Str=string.Empty;
		if(daTab!=null)
		{
			if(daTab.Rows.Count>0)
				if(!Convert.IsDBNull(daTab.Rows[0]["ConTent"]))
					Str=System.Text.Encoding.GetEncoding("gb2312").GetString((Byte[])(daTab.Rows[0]["ConTent"]));
			daTab.Dispose();
		}
		Str+="&nbsp;";
		return Str;
	}

	#region Web 窗体设计器生成的代码
	/// <summary>
	/// InitializeComponent hooks Page_Load before base.OnInit, so the handler is in place before
	/// the Load event fires.
	/// </summary>
	override protected void OnInit(EventArgs e)
	{
		//
		// CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
		//
		InitializeComponent();
		base.OnInit(e);
	}
	
	/// <summary>
	/// 设计器支持所需的方法 - 不要使用代码编辑器修改
	/// 此方法的内容。
	/// </summary>
	private void InitializeComponent()
	{    
		this.Load += new System.EventHandler(this.Page_Load);
	}
	#endregion
}
