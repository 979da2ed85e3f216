/*
 * Loads the room styles for the room id given in the request's "Mid" value and adds each one to
 * the stylelist drop-down, showing the style name and using the style id as the item value.
 */
using System;
using System.Data;
using System.Web.UI;

public class Chat_RoomStyle : System.Web.UI.Page
{
    protected System.Web.UI.HtmlControls.HtmlHead Head1;
    protected System.Web.UI.HtmlControls.HtmlTableCell current_preview;
    protected System.Web.UI.HtmlControls.HtmlSelect stylelist;
    protected System.Web.UI.HtmlControls.HtmlTableCell choose_preview;
    protected System.Web.UI.HtmlControls.HtmlForm form1;

    public int Mid;

    protected void Page_Load(object sender, EventArgs e)
    {
        Chat.ChatCls.DBBox db = Chat.ChatCls.DBBox.GetInstance();
        // A missing Mid converts to 0, and a non-numeric Mid throws a FormatException.
        Mid = Convert.ToInt32(Request["Mid"]);
        DataView dv = db.dvRoomStyleList(Mid);
        System.Web.UI.WebControls.ListItem li = null;
        foreach (DataRowView d in dv)
        {
            li = new System.Web.UI.WebControls.ListItem(Chat.ChatCls.ChatUtility.GetNotNullValue(d["UIStyleName"], "string").ToString(), d["UIStyleID"].ToString());
            this.stylelist.Items.Add(li);
        }
    }
}
