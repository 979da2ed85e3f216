/*
 * Adds or edits a chat room, chosen by the "action" query value ("add" or "upd") and the room id
 * in "Mid". On first load the form gets default dates or the stored room's values. On the button
 * click a ChatRoom is built from the posted form, saved through the shared DBBox instance, and its
 * allowed-user rows are written from the session list "ArrayUsers". A script then refreshes the
 * opener's room list and closes the window.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Web;
using System.Web.Profile;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.Security;

using DBBox = Chat.ChatCls.DBBox;
using ChatRoom = Chat.ChatCls.ChatRoom;
using ChatUser = Chat.ChatCls.ChatUser;
using ChatUtility = Chat.ChatCls.ChatUtility;

public class Chat_UpdateRoom : System.Web.UI.Page, IRequiresSessionState
{
	protected TextBox tb_Name;
	protected TextBox tb_Description;
	protected TextBox tb_Announcement;
	protected TextBox tb_StartDate;
	protected TextBox tb_EndDate;
	protected CheckBox cb_limitusrs;
	protected HtmlAnchor a;
	protected CheckBox cb_Public;
	protected CheckBox cb_Enable;
	protected Button ButtonAddNew;
	protected Button ButtonUpdate;
	protected HtmlForm form1;
	private DBBox db;
	private ChatRoom aChatRoom;
	protected string action;
	protected int Mid;
	protected string strtype;
    protected DefaultProfile Profile
    {
        get
        {
            return (DefaultProfile)Context.Profile;
        }
    }
    protected ASP.global_asax ApplicationInstance
    {
        get
        {
            return (ASP.global_asax)Context.ApplicationInstance;
        }
    }
    protected void Page_Load(object sender, EventArgs e)
    {
        action=Request.QueryString["action"].ToString();
        // Convert.ToInt32 returns 0 when "Mid" is absent, so an add request without it gets Mid 0.
        Mid=Convert.ToInt32(Request.QueryString["Mid"]);
        tb_StartDate.Attributes.Add("onDblClick","ShowDateTime(this,'date' )");
        tb_EndDate.Attributes.Add("onDblClick","ShowDateTime(this,'date')");
        ButtonUpdate.Attributes.Add("onclick","window.close()");
        // Shows or hides the limit-users link on the client as the checkbox changes, with no
        // postback.
        cb_limitusrs.Attributes.Add("onclick","if(this.checked){document.all('a').style.display='';}else{document.all('a').style.display='none'}");
        // The random suffix makes each dialog URL different.
        a.Attributes.Add("onclick","callDialog('LimitUser.aspx?Mid="+Mid+"&action=upd&'+Math.random(),630,370)");
        db=DBBox.GetInstance();
        // Only the first request fills the controls, so a postback keeps the values the user
        // typed.
        if(!Page.IsPostBack)
        {
             if(action=="add")
             {
            	strtype="添加";
                tb_StartDate.Text=System.DateTime.Now.ToShortDateString();
                // AddMonths clamps to the end of a shorter month, so a start of 31 January gives
                // an end of 28 or 29 February.
                tb_EndDate.Text=System.DateTime.Now.AddMonths(1).ToShortDateString();
            }
            else if(action=="upd")
            {
            	strtype="更新";
	            aChatRoom=db.GetAChatRoom(Mid);
	            tb_Name.Text=aChatRoom.Name;
	            tb_Description.Text=aChatRoom.Desc ;
	            tb_StartDate.Text=aChatRoom.StartTime ;
	            tb_EndDate.Text=aChatRoom.EndTime ;
	            tb_Announcement.Text=ChatUtility.GetContent(aChatRoom.News );
	            cb_limitusrs.Checked=aChatRoom.IsLimitUsrs;
	            // Sets the link's starting visibility on the server to match the stored flag, as
	            // the client script does later on each click.
	            if(cb_limitusrs.Checked)
	            {
	                a.Attributes.CssStyle["display"]="";
	            }
	            else
	            {
	                a.Attributes.CssStyle["display"]="none";
	            }
	            cb_Enable.Checked=aChatRoom.IsEnable;
	            cb_Public.Checked=aChatRoom.IsSecret;
            }
        }
    }
    protected void Page_UnLoad(object sender, EventArgs e)
    {
        // Runs at the end of every request to this page, so the user list must be filled between
        // the first load and the postback.
        Session.Remove("ArrayUsers");
    }

    override protected void OnInit(EventArgs e)
    {
		// CODEGEN: This call is required by the ASP.NET Web Form Designer.
		InitializeComponent();
		base.OnInit(e);
	}
	private void InitializeComponent()
	{
		this.Load += new System.EventHandler(this.Page_Load);
        this.Unload += new System.EventHandler(this.Page_UnLoad);
        
	}
	protected void ButtonAddNew_Click(object sender, EventArgs e)
    {
         // Stops with an error text when the query string has no action.
         if(action==null)
        {
            Response.Write("[参数非法]");
            Response.End();
            return;
        }
        if(action=="add")
        {
            aChatRoom=new ChatRoom();
            // Reads the raw posted values by field name instead of through the TextBox controls.
            aChatRoom.Name=Request["tb_Name"].ToString();
            aChatRoom.Desc =Request["tb_Description"].ToString();
            aChatRoom.News =ChatUtility.Cbyte(Request["tb_Announcement"]);
            aChatRoom.StartTime =Request["tb_StartDate"].ToString();
            aChatRoom.EndTime =Request["tb_EndDate"].ToString();
            aChatRoom.IsEnable =cb_Enable.Checked;
            aChatRoom.IsSecret =cb_Public.Checked;
            aChatRoom.IsLimitUsrs =cb_limitusrs.Checked;
            db.AddAChatRoom(aChatRoom);
            if(Session["ArrayUsers"]!=null)
            {
                ArrayList al=(ArrayList)Session["ArrayUsers"];
                string[] array;
                ChatUser cu;
                // Each item has the form "uid|name", e.g. "12|tom" gives UserUID 12 and UserName
                // "tom", with OnlineStatus 0.
                foreach (string item in al)
                {

                    array=item.Split(new char[]{'|'});
                    cu=new ChatUser();
                    cu.RoomID =aChatRoom.ID;
                    cu.UserUID =int.Parse(array[0]);
                    cu.UserName =array[1];
                    cu.OnlineStatus =0;
                    db.AddALimitChatUser(cu);                    
                }
            }
            // Calls the opener's refresh through dialogArguments, then closes the dialog.
            Response.Write("<script>dialogArguments.RefreshRoomList('add',0);self.close()</script>");
	    }
	    else
	    {
		    if(action=="upd")
		    {
		        // Builds the room around the existing id so the update targets room Mid.
		        aChatRoom=new ChatRoom(Mid);
		        aChatRoom.Name=Request["tb_Name"].ToString();
		        aChatRoom.Desc =Request["tb_Description"].ToString();
		        aChatRoom.News =ChatUtility.Cbyte(Request["tb_Announcement"]);
		        aChatRoom.StartTime =Request["tb_StartDate"].ToString();
		        aChatRoom.EndTime =Request["tb_EndDate"].ToString();
		        aChatRoom.IsEnable =cb_Enable.Checked;
		        aChatRoom.IsSecret =cb_Public.Checked;
		        aChatRoom.IsLimitUsrs =cb_limitusrs.Checked;
		        
		        db.UpdAChatRoom(aChatRoom);
		        if(aChatRoom.IsLimitUsrs)
		        {   
		           // With no session list the existing limit rows are kept. With a list, every old
		           // row is deleted before the new ones are added.
		           if(Session["ArrayUsers"]!=null)
		           {
		               db.DelMoreChatUser(Mid);
		               ArrayList al=(ArrayList)Session["ArrayUsers"];
                       string[] array;
                       ChatUser cu;
                       foreach (string item in al)
                       {
                            array=item.Split(new char[]{'|'});
                            cu=new ChatUser();
                            cu.RoomID =aChatRoom.ID;
                            cu.UserUID =int.Parse(array[0]);
                            cu.UserName =array[1];
                            cu.OnlineStatus =0;
                            db.AddALimitChatUser(cu);                    
                       }
		           }
		            
		        }
		        else
		        {
		            // A room without a user limit has all its limit rows removed.
		            db.DelMoreChatUser(Mid);
		        }
		        // Here the refresh function is reached two frames up from the dialog's opener and
		        // is given the updated room id.
		        Response.Write("<script>dialogArguments.parent.parent.RefreshRoomList('upd',"+Mid+");self.close()</script>");
		    }
	    }
    }
	
}
