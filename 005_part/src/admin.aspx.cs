/***************************表格模式聊天室管理界面**************************/

using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Ajax;

public partial class Chat_Admin : System.Web.UI.Page
{
    ClsPub clpub = new ClsPub();
    public Chat_Admin()
    {

    }
    private void Page_Load(object sender, System.EventArgs e)
    {
        // Registers this page type with the Ajax library on every load, so client script can call
        // the methods marked with AjaxMethod below.
        Utility.RegisterTypeForAjax(typeof(Chat_Admin));
        GARRAVEXLibrary.UserConfig uf = new GARRAVEXLibrary.UserConfig();
        // The CategoryPicTR row is hidden when the CategoryPic setting is false; setting display
        // to an empty string restores the row's default display.
        if (!uf.CategoryPic)
        {
            this.CategoryPicTR.Style.Add("display", "none");
        }
        else
        {
            this.CategoryPicTR.Style.Add("display", "");
        }
    }

    /// <summary>
    /// Session state is available read-write to this call when client script makes it.
    /// </summary>
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    //房间列表
    public string RoomListHtml()
    {
        Chat.ChatCls.DBBox db = Chat.ChatCls.DBBox.GetInstance();
        DataView dv = db.dvRoomList;
        int mid = 0;
        string mname = "";
        string mdesc = "";
        DataRowView drv = null;

        System.Text.StringBuilder sbuilder = new System.Text.StringBuilder("<table  border='0' cellspacing='0' cellpadding='0'>");
        // An empty room list still returns a valid markup string: just the opening and closing
        // table tags.
        for (int i = 0; i < dv.Count; i++)
        {
            drv = dv[i];
            mid = Convert.ToInt32(drv["Mid"]);
            // Names and descriptions are HTML-encoded, and apostrophes are also encoded, because
            // the values are placed inside single-quoted attributes such as MName.
            mname = HttpUtility.HtmlEncode(Chat.ChatCls.ChatUtility.GetNotNullValue(drv["MName"],"string").ToString()).Replace("'", "&#39;");
            mdesc = HttpUtility.HtmlEncode(Chat.ChatCls.ChatUtility.GetNotNullValue(drv["MDesc"],"string").ToString()).Replace("'", "&#39;");

            sbuilder.Append("<tr onmouseover='MVItem(this);' ");
            sbuilder.Append("onmouseout='MOItem(this);' ");
            sbuilder.Append("onclick='HLItem(this);' ");
            // The Mid and MName attributes put the room's id and encoded name on the row element
            // that the inline handlers receive as this.
            sbuilder.Append("Mid='" + mid.ToString() + "' ");
            sbuilder.Append("MName='" + mname + "' ");
            sbuilder.Append(">");
            sbuilder.Append("<td width=90 valign='middle' align='left'>");
            sbuilder.Append("<div style='margin-top:2px'>");
            sbuilder.Append("&nbsp;<img src='images/home.gif'/ align='middle'>&nbsp;");
            sbuilder.Append("<span style='font-size:12px'>");
            sbuilder.Append(mname);
            sbuilder.Append("</span>");
            sbuilder.Append("</div>");
            sbuilder.Append("</td>");
            sbuilder.Append("<td width=90 style='font-size:12px' valign='middle' align='left'>");
            sbuilder.Append("<div style='margin-top:2px;color:#808080;'>");
            sbuilder.Append(mdesc);
            sbuilder.Append("</div></td></tr>");

            // After each room row comes a 3-pixel separator row spanning both columns.
            sbuilder.Append("<tr><td colspan='2' align='center' background='images/indexin_33.jpg' height='3'></td></tr>");

        }
        sbuilder.Append("</table>");
        return sbuilder.ToString();
    }
    //删除聊天室
    [AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public bool DeleteAChatRoom(int mid)
    {
        Chat.ChatCls.DBBox db = Chat.ChatCls.DBBox.GetInstance();
        // The room is built from its id alone, and the bool returned by DelAChatRoom goes straight
        // back to the client.
        Chat.ChatCls.ChatRoom room = new Chat.ChatCls.ChatRoom(mid);
        return db.DelAChatRoom(room);
    }

    protected override void OnInit(EventArgs e)
    {
        // Subscribes Page_Load to the Load event, which must happen before the page raises Load.
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent()
    {
        this.Load += new System.EventHandler(this.Page_Load);
    }
}
