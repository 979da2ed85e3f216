using System;
using System.IO;
using System.Web.UI.HtmlControls;

/// <summary>
/// ChatNew/Link.aspx?Yid=&amp;Tid=&amp;type=XS|JS (written): the visitor Yid asks the person online Tid to a talk of two in 064's
/// visitors' room (SetChatPerson r=-2 销售 for XS, else r=-3 技术支持), under the name ws-Yid-NNN that 064 gives him, so that
/// each visitor has his own talk; the talk's window (009) opens, and Tid finds the request in 018.
/// Linked by 080's WebServiceEntrance (its type) and 003's OnlineService (its 技术支持组, no type).
/// </summary>
public partial class ChatNew_Link : System.Web.UI.Page
{
    protected HtmlGenericControl Message;

    protected void Page_Load(object sender, EventArgs e)
    {
        string yid = Request.QueryString["Yid"];
        string tid = Request.QueryString["Tid"];
        // the visitor comes from a page of another site, with no session here: logged in as the guest, as 080 does
        new LoginAnyone().CheckLogin("", "");

        LoginUser target = new LoginUser();
        target.Uid = Convert.ToInt32(tid);
        if (!new LoginInfo().OnlineStatus(target))
        {
            Message.InnerText = "抱歉，对方暂时不在线，请留言！";
            return;
        }

        string system = Request.QueryString["type"] == "XS" ? "-2" : "-3";
        StringWriter answer = new StringWriter();
        Server.Execute("Server.aspx?action=SetChatPerson&r=" + system + "&t=" + tid + "&s=" + yid, answer);
        string[] room = answer.ToString().Split(',');
        if (room[0] == "1")
            Response.Redirect("chatPerson.aspx?r=" + room[1] + "&t=" + tid + "&s=" + room[2]);
        else
            Message.InnerText = "已向对方发起过对话请求！";
    }
}
