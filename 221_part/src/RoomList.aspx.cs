/*
 * Fills the roomlist element with HTML built by RoomOperate.GetRoomListAdmin for the current
 * user's id, then hides the add button unless UserConn reports an admin.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using GARRAVEX.UserConn;
using Chat.ChatNew;
public partial class chatNew_RoomList : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {

        int MUID = GetUID();
        MRoomInfo m = new MRoomInfo();
        m.MUID = MUID;
        RoomOperate o = new RoomOperate();
        roomlist.InnerHtml = o.GetRoomListAdmin(m);

        UserConn u = new UserConn();
        // The button is hidden with CSS display:none, so it still renders in the page markup.
        if (!u.IsAdmin()) { add.Style.Add("display", "none"); }

    }

    private int GetUID()
    {
        UserConn conn = new UserConn();
        System.Data.SqlClient.SqlConnection DBconn = conn.GetSqlDBconn(ClsPub.curSV, ClsPub.curDB);

        // The id comes from ClsPub.curUID, not from DBconn, which is closed before returning.
        int uid = ClsPub.curUID;

        DBconn.Close();
        return uid;
    }
}
