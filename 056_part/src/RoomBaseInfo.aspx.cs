/*
 * Displays one chat room read-only: the id from the query string "Mid" selects a room from DBBox's
 * shared instance, whose text fields fill labels and whose three flags set checkboxes. OnInit
 * hooks Page_Load to the Load event.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using Chat.ChatCls;

public partial class Chat_RoomBaseInfo : System.Web.UI.Page
{
    protected Label lb_Name;
    protected Label lb_Description;
    protected Label lb_StartTime;
    protected Label lb_EndTime;
    protected Label lb_Announcement;
    protected CheckBox cb_limitusrs;
    protected CheckBox cb_Secret;
    protected CheckBox cb_Enable;
    protected HtmlForm form1;
    
    public int Mid;

    protected void Page_Load(object sender, EventArgs e)
    {
        // A missing Mid becomes 0, and a non-numeric one throws FormatException.
        Mid = Convert.ToInt32(Request.QueryString["Mid"]);
        DBBox dbBox = DBBox.GetInstance();
        ChatRoom acr = dbBox.GetAChatRoom(Mid);
        lb_Name.Text = HttpUtility.HtmlEncode(acr.Name);
        lb_Description.Text = HttpUtility.HtmlEncode(acr.Desc);
        lb_StartTime.Text = HttpUtility.HtmlEncode(acr.StartTime);
        lb_EndTime.Text = HttpUtility.HtmlEncode(acr.EndTime);
        lb_Announcement.Text = ChatUtility.GetContent(acr.News);
        cb_limitusrs.Checked = acr.IsLimitUsrs;
        cb_Enable.Checked = acr.IsEnable;
        cb_Secret.Checked = acr.IsSecret;
        // Clicking restores the stored state, for example "this.checked=1" when the flag is true,
        // so the boxes cannot be toggled in the browser.
        cb_limitusrs.Attributes.Add("onclick", "this.checked=" + Convert.ToInt16(acr.IsLimitUsrs));
        cb_Enable.Attributes.Add("onclick", "this.checked=" + Convert.ToInt16(acr.IsEnable));
        cb_Secret.Attributes.Add("onclick", "this.checked=" + Convert.ToInt16(acr.IsSecret));

    }

    protected override void OnInit(EventArgs e)
    {
        // Registers the handler during Init so that it is attached before the Load event fires.
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent()
    {
        this.Load += new EventHandler(Page_Load);
    }
}
