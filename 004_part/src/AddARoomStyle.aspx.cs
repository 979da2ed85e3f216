/*
 * Shows a form for defining a chat room style and saves what the user picks. On load, the "action"
 * query value chooses a blank form ("add") or one filled from the style found by UIStyleId through
 * DBBox ("upd"). On submit, Button1_ServerClick1 reads the six picks from posted fields hid0 to
 * hid5 plus the name, and stores them as a new ChatRoomStyle tied to the "mid" query value. It
 * then writes script that alerts, submits the first form reached through window.dialogArguments
 * and closes the window.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Chat.ChatCls;

public partial class Chat_AddARoomStyle : System.Web.UI.Page
{
	protected System.Web.UI.HtmlControls.HtmlInputText stylename;
	protected System.Web.UI.HtmlControls.HtmlTableCell select0;
	protected System.Web.UI.HtmlControls.HtmlTableCell select1;
	protected System.Web.UI.HtmlControls.HtmlTableCell select2;
	protected System.Web.UI.HtmlControls.HtmlTableCell select3;
	protected System.Web.UI.HtmlControls.HtmlTableCell select4;
	protected System.Web.UI.HtmlControls.HtmlTableCell select5;
	protected System.Web.UI.HtmlControls.HtmlInputButton Button1;

	protected void Page_Load(object sender, System.EventArgs e)
	{
		// A missing "action" parameter makes ToString throw, and Page_Load also runs on postback,
		// so every request to this page needs it.
		string action = this.Request.QueryString["action"].ToString();

		#region add

		if (action == "add")
		{
            
			stylename.Value = "";
			//interface
            select0.InnerText = "----------选择----------";
            select1.InnerText = "----------选择----------";
            select2.InnerText = "----------选择----------";
            select3.InnerText = "----------选择----------";
            select4.InnerText = "----------选择----------";
            select5.InnerText = "----------选择----------";

		}
		#endregion

		#region update

		if (action == "upd")
		{
			
			// Convert.ToInt32 gives 0 when UIStyleId is absent and throws FormatException on
			// non-numeric text.
			int UIStyleId    = Convert.ToInt32(this.Request.QueryString["UIStyleId"]);
			DBBox box = DBBox.GetInstance();
			ChatRoomStyle style = box.GetARoomStyle(UIStyleId);
            
            //set basic info

			stylename.Value = style.StyleName;
			
            //interface

			select0.InnerHtml = "<span style=\"FONT: 12px '" + HttpUtility.HtmlAttributeEncode(style.FontName) + "'\" value=\"" + 
				HttpUtility.HtmlAttributeEncode(style.FontName) +"\">"+ HttpUtility.HtmlEncode(style.FontName) +"</span>";
			// Each cell keeps the stored setting in a value attribute; text values are
			// HTML-encoded, while the numeric size, italic and underline are written as they are.
			select1.InnerHtml = "<span style=\"FONT: " + style.FontSize + "px 'Arial'\" value=\"" + 
				style.FontSize + "\">";
			select2.InnerHtml = "<A class=\"n cs fRd1\"><B class=cb></B><SPAN value=\""+
				HttpUtility.HtmlAttributeEncode(style.FontColor) +"\"></SPAN></A>";
			// Italic and underline show 否 for 0 and 是 for any other number.
			select3.InnerHtml = "<SPAN class=\"n\" value=\"" + style.ItaLic +"\">"+(style.ItaLic==0? "否":"是") +"</SPAN></A>";
			select4.InnerHtml = "<SPAN class=\"n\" value=\"" + style.UnderLine +"\">"+(style.UnderLine==0? "否":"是") +"</SPAN></A>";
			select5.InnerHtml = "<A class=\"n cs fRd1\"><B class=cb></B><SPAN value=\""+
				HttpUtility.HtmlAttributeEncode(style.BackGroundColor) +"\"></SPAN></A>";
		}
		#endregion
	}

	#region Web 窗体设计器生成的代码
	override protected void OnInit(EventArgs e)
	{
		//
		// CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
		//
		InitializeComponent();
		// InitializeComponent wires Page_Load to Load before base.OnInit runs.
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

	protected void Button1_ServerClick1(object sender, System.EventArgs e)
	{
		
		string fn      = this.Request.Form["hid0"].ToString();	
		// Convert.ToInt16 gives 0 for a missing field and throws for text or values above 32767;
		// the string fields throw when absent because ToString is called on null.
		short  fs	   = Convert.ToInt16(this.Request.Form["hid1"]);	
		string fc      = this.Request.Form["hid2"].ToString();	
		short  itl     = Convert.ToInt16(this.Request.Form["hid3"]);	
		short  unl     = Convert.ToInt16(this.Request.Form["hid4"]);	
		string bc      = this.Request.Form["hid5"].ToString();	

		string styleNm = this.Request.Form["stylename"].ToString();

		// mid comes from the query string, so the posting URL must keep it, or 0 is stored.
		int MId   = Convert.ToInt32(this.Request.QueryString["mid"]);
		
        ChatRoomStyle roomStyle = new ChatRoomStyle();
		roomStyle.StyleName   = styleNm;
		roomStyle.FontName    = fn;
		roomStyle.FontSize    = fs;
		roomStyle.FontColor   = fc;
		roomStyle.ItaLic      = itl;
		roomStyle.UnderLine   = unl;
		roomStyle.BackGroundColor   = bc;
		roomStyle.MID         = MId;

		DBBox box = DBBox.GetInstance();
		// A new style is added even when the page was opened with "upd".
		box.AddAChatRoomStyle(roomStyle);

		// Encoding keeps quotes in the name from ending the alert's string literal.
		Response.Write("<script>alert('成功添加样式:" + HttpUtility.JavaScriptStringEncode(styleNm) +"');");
		Response.Write("window.dialogArguments.document.forms[0].submit();");
		Response.Write("self.close();</script>");

	}
}
