/*
 * Renders a chat room's member list as HTML and provides Ajax-callable methods for the page's
 * client script. On load, it reads Mid from the query string and loads that room's info. It then
 * checks whether the room's end date has passed, and if so hides the editing controls before
 * building the member HTML with that timeout flag. The Ajax methods each look up room or member
 * data by mid on their own, and two of them store non-empty id strings in session.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Ajax;

using System.Data.SqlClient;
/// <summary>
///饗渠植㞔贋
/// </summary>

public partial class Chat_roommember : System.Web.UI.Page
{
 
    protected override void OnInit(EventArgs e)
    {
        // Page_Load is attached here, before base.OnInit runs, so it is in place before the Load
        // event fires.
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent()
    {
        this.Load += new EventHandler(Page_Load);
    }
   
    protected void Page_Load(object sender, EventArgs e)
    {
        // Registers this page type so that its AjaxMethod-marked public methods can be called from
        // client script.
        Utility.RegisterTypeForAjax(typeof(Chat_roommember));
        // A missing Mid converts to 0, while a non-numeric Mid throws a FormatException.
        int mid = Convert.ToInt32(Request.QueryString["Mid"]);
        bool Istimeout = false ;
        Chat.ChatNew.MRoomInfo info = new Chat.ChatNew.MRoomInfo()  ;
        Chat.ChatNew.RoomOperate roomface = new Chat.ChatNew.RoomOperate();
        info.MID = mid;
         roomface.GetRoomInfo(info);
        string result, stringday;
        DateTime day=DateTime.Now;
        result = day.ToString("yyyy-MM-dd HH:mm:ss");   
        stringday = Convert.ToDateTime(info.EndDate).ToString("yyyy-MM-dd HH:mm:ss");
        // Both times are cut to whole seconds before comparing. For example, now 10:00:00.700
        // against an end of 10:00:00 is equal, so the room is not yet timed out.
        if (DateTime.Parse(result) > DateTime.Parse(stringday))
        {
            this.TimeoutSet() ;
            Istimeout = true ;
        }       
        div_members.InnerHtml = LoadRoomMember(mid, Istimeout);  
    }
    //仁き粕
    private void TimeoutSet()
    {
        but_add.Style.Add("display", "none");
        but_del.Style.Add("display", "none");
        span_mail.Style.Add("display", "none");
        span_prompt.Style.Add("display", "none");
        // Removes the confirm cell's child controls outright rather than hiding them.
        td_confirm.Controls.Clear();
    }
   //均桁塘
    private string  LoadRoomMember(int Mid,bool timeout)
    {
        Chat.ChatNew.MMembersInfo info = new Chat.ChatNew.MMembersInfo()  ;
        Chat.ChatNew.RoomMemberOperate member = new Chat.ChatNew.RoomMemberOperate();
        info.MID = Mid;
        int curUID = ClsPub.curUID;
        return member.MembersHTML(info, curUID, timeout);
    }
    //姥幣塘
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
  public  void MembersDel(int mid,int muid)
    {
        Chat.ChatNew.MRoomInfo room = new Chat.ChatNew.MRoomInfo();
        room.MID = mid;
        new Chat.ChatNew.RoomOperate().GetRoomInfo(room);
        // Returns silently, deleting nothing, when the current user differs from the room's MUID.
        if (room.MUID != ClsPub.curUID) return;
        Chat.ChatNew.MMembersInfo mem = new Chat.ChatNew.MMembersInfo();
        mem.MUID = muid ;
        mem.MID = mid;
        Chat.ChatNew.RoomMemberOperate mm= new Chat.ChatNew.RoomMemberOperate();
        mm.Del(mem);
    }

    //sessionWMsession
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public void MailSession(string mailuids)
    {
        // An empty string leaves any earlier session value unchanged.
        if ( mailuids == string.Empty) return;
        Session.Add("mailuids", mailuids);
    }

    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public void PromptSession(string promptuids)
    {
        if (promptuids == string.Empty) return;
        Session.Add("promptuids", promptuids);
    }

    //校琴CID
     [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public int GetCID(int mid) 
    {
       Chat.ChatNew.MRoomInfo info = new Chat.ChatNew.MRoomInfo()  ;
       Chat.ChatNew.RoomOperate roomface = new Chat.ChatNew.RoomOperate();
       info.MID = mid;
       roomface.GetRoomInfo(info);
       // Returns the CID that GetRoomInfo filled into info.
       return info.CID;
    }
}
