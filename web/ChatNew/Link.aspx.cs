using System;
using System.IO;
using System.Web.UI.HtmlControls;

/// <summary>
/// ChatNew/Link.aspx?Yid=&amp;Tid= (written): the visitor Yid asks the person online Tid to a talk of two, as 313 asks one
/// (064 SetChatPerson, the system room 3Hmis在线用户交流), and the talk's window (009) opens; Tid finds the request in 018.
/// Linked by 003's OnlineService and 080's WebServiceEntrance.
/// </summary>
public partial class ChatNew_Link : System.Web.UI.Page
{
    protected HtmlGenericControl Message;

    protected void Page_Load(object sender, EventArgs e)
    {
        string yid = Request.QueryString["Yid"];
        string tid = Request.QueryString["Tid"];

        LoginUser target = new LoginUser();
        target.Uid = Convert.ToInt32(tid);
        if (!new LoginInfo().OnlineStatus(target))
        {
            Message.InnerText = "抱歉，对方暂时不在线，请留言！";
            return;
        }

        StringWriter answer = new StringWriter();
        Server.Execute("Server.aspx?action=SetChatPerson&r=-1&t=" + tid + "&s=" + yid, answer);
        string[] room = answer.ToString().Split(',');
        if (room[0] == "1")
            Response.Redirect("chatPerson.aspx?r=" + room[1] + "&t=" + tid + "&s=" + yid);
        else
            Message.InnerText = "已向对方发起过对话请求！";
    }
}
