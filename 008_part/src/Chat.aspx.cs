/*
 * Code-behind for a chat room page. On every request it reads the room id and user id from the
 * query string, trims the editor toolbar and shows the room announcement; the edit control for the
 * announcement is shown only to the room's owner. On the first request only, it also shows the
 * room name and applies the room's stored font and colour style to the panes. Two Ajax methods
 * check the session user (ClsPub.curUID): one lets the room owner replace the announcement, the
 * other saves a chat message and passes it to Engine.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Chat.ChatNew;
using static Chat.ChatNew.Global;
using System.Text;

public partial class ChatNew_Chat: System.Web.UI.Page {

	public int mid;
	public int muid;

	protected void Page_Load(object sender, EventArgs e) {
		// Registers this page type so the methods marked AjaxMethod below can be called from
		// client script.
		Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_Chat));
		 
		// A missing query value converts to 0; a non-numeric one throws a FormatException.
		mid = Convert.ToInt32(Request.QueryString["r"]);
		muid = Convert.ToInt32(Request.QueryString["u"]);

		EditControl1.ControlHeight = 141;
		EditControl1.Button_Indent = false ;
		EditControl1.Button_Outdent = false;
		EditControl1.Button_Justifycenter = false;
		EditControl1.Button_Justifyleft = false;
		EditControl1.Button_Justifyright = false;
		EditControl1.Button_setMode = false;
		EditControl1.Button_Insertorderedlist = false;
		EditControl1.Button_Insertunorderedlist = false;
		EditControl1.Button_Usualphrase = false;
		EditControl1.Button_Copy = false;
		EditControl1.Button_Cut = false;
		EditControl1.Button_Paste = false;

		MRoomInfo RoomInfo = new MRoomInfo();
		RoomInfo.MID = mid;
		RoomOperate RoomOprea = new RoomOperate();
		RoomOprea.GetRoomInfo(RoomInfo);

		// The announcement edit control is shown only when the room's owner id matches the session
		// user.
		if (RoomInfo.MUID == ClsPub.curUID){
		   opmnews.Style.Add("visibility","visible"); 
		}
		
		// This runs on postbacks too, so the announcement is reloaded on each request, while the
		// name and style below are set only on the first request.
		string MNews = ChatUtility.GetContent(RoomInfo.MNews); 
		roomnews.InnerText = MNews;

		if (!Page.IsPostBack) {
			RoomName.InnerHtml = RoomInfo.MName;
			   
			MRoomStyleInfo RoomStyle = new MRoomStyleInfo();
			RoomStyle.MID = Convert.ToInt64(mid);

			RoomStyleOperate RoomStyleOprea = new RoomStyleOperate(); 
			// When this returns false, no style is applied and the panes keep their markup
			// defaults.
			bool flag = RoomStyleOprea.GetRoomStyle(RoomStyle);
			
			if (flag) {
				string fontFamily = RoomStyle.FontName;
				// For example, a FontSize of 12 gives "12px".
				string fontSize   = Convert.ToString(RoomStyle.FontSize) + "px";
				string fontcolor  = RoomStyle.FontColor;
				// A zero flag gives an empty CSS value, so no italic or underline is set.
				string fontitalic = RoomStyle.Italic == 0 ? "" : "italic";
				string fontunderline = RoomStyle.UderLine == 0 ? "" : "underline";
				string backcolor  = RoomStyle.BackGroundColor;
				 
				chatbuffer.Style.Add("font-family",fontFamily);
				chatbuffer.Style.Add("font-size",fontSize);
				chatbuffer.Style.Add("color",fontcolor);
				chatbuffer.Style.Add("font-style",fontitalic);
				chatbuffer.Style.Add("text-decoration",fontunderline);
				chatpane.Style.Add("background-color",backcolor);

				userlist.Style.Add("font-family",fontFamily);
				userlist.Style.Add("font-size",fontSize);
				userlist.Style.Add("color",fontcolor);
				userlist.Style.Add("font-style",fontitalic);
				userlist.Style.Add("text-decoration",fontunderline);
				userlist.Style.Add("background-color",backcolor);
				userpane.Style.Add("background-color",backcolor);

				roomnews.Style.Add("font-family",fontFamily);
				roomnews.Style.Add("font-size",fontSize);
				roomnews.Style.Add("color",fontcolor);
				roomnews.Style.Add("font-style",fontitalic);
				roomnews.Style.Add("text-decoration",fontunderline);
				roomnews.Style.Add("background-color",backcolor);
				
			}
		   

		}

	}
		

	/// <summary>
	/// 更新聊天室公告
	/// </summary>
	/// <param name="mid">房间ID</param>
	/// <param name="MNews">新公告</param>
	[Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
	public string UpdateRoomNews(int mid, int muid,string MNews ) {
		MRoomInfo RoomInfo = new MRoomInfo();
		RoomInfo.MID = mid;
		RoomOperate RoomOprea = new RoomOperate();
		RoomOprea.GetRoomInfo(RoomInfo);

		// A caller who is not the owner gets the current announcement back, and nothing is
		// written.
		if (RoomInfo.MUID != ClsPub.curUID) {
			return ChatUtility.GetContent(RoomInfo.MNews);
		}

		ChatUtility.WriteContent("MRoom", Convert.ToInt64(mid),muid, MNews);  
         
		// Reloads the room so that the text returned is the stored announcement after the write.
		RoomOprea.GetRoomInfo(RoomInfo);

		return ChatUtility.GetContent(RoomInfo.MNews);
	}

	/// <summary>
	/// 记录聊天室消息并写入聊天内容
	/// </summary>
	[Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
	public void postGenMsg(string muid, int mid, string rname, string text) { 
		string s_text = HttpUtility.UrlDecode(text);
		string s_rname = HttpUtility.UrlDecode(rname);

		// The key has the form "mid,muid"; for example, room 5 and user "7" give "5,7". The two
		// Engine checks below use this key.
		StringBuilder key = new StringBuilder();
		key.Append(System.Convert.ToString(mid));
		key.Append(",");
		key.Append(muid);
		// Posts whose user id differs from the session user are dropped silently. A non-numeric
		// muid throws an exception here.
		if (Convert.ToInt32(muid) != ClsPub.curUID) return;
		if (s_text == string.Empty) {
			Response.Write("");
			return;
		}
		// 判断GUID在ChatManager和PingManager是否存在，不存在则直接返回
		if (!Engine.GuidExists(key.ToString()) && !Engine.PingExists(key.ToString())) {
			return;
		} 
		MRecordInfo RecordInfo = new MRecordInfo();
		RecordInfo.MID = mid;
		RecordInfo.MName = s_rname;
		RecordInfo.SenderUID = Convert.ToInt32(muid);
		RecordInfo.TargetUID = 0;

		RoomRecordOperate RecOptrea = new RoomRecordOperate();
		// CRID and CreateDate are read from this object after the call, so RecordAdd is expected
		// to fill them in.
		RecOptrea.RecordAdd(RecordInfo);

		long mrid = RecordInfo.CRID;
		string lastdate = RecordInfo.CreateDate;

		// The message text is stored under the new record id, separately from the record row.
		ChatUtility.WriteContent("MRecord", mrid, Convert.ToInt32(muid), s_text); 
	 	Engine.AddText(muid, s_text, mid, lastdate);
	}
}
