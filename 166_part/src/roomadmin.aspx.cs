/*
 * Registers the page for Ajax on load so client script can call AddMemberFirst, which saves a
 * member record pairing MID with ClsPub.OperationUid through RoomMemberOperate.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Ajax;
using Chat.ChatNew;

public partial class ChatNew_roomadmin : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_roomadmin));
    }

    [Ajax.AjaxMethod(HttpSessionStateRequirement.ReadWrite)]
    public void AddMemberFirst(int MID)
    {
        MMembersInfo rm = new MMembersInfo();
        rm.MID = MID;
        // The owning user comes from ClsPub.OperationUid, not from the Ajax caller's arguments.
        rm.MUID = ClsPub.OperationUid;

        RoomMemberOperate rmo = new RoomMemberOperate();
        rmo.Add(rm);
    }
}
