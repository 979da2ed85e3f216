using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class CheckCard_Check : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Runs on every request, postbacks included, and writes a script that calls the page's
        // Click() function once the current script finishes.
        JavaScript.Text = "<Script>var hand=setTimeout('Click()',0);</Script>";
    }

    /// <summary>
    /// Writes a message box with the title and text, a link to url and a script that goes to url
    /// after 3000 ms; Response.End stops the request, so no code after a call to this method runs.
    /// </summary>
    private void ReaponseW(string head, string body, string url)
    {       
        Response.Write("<br><br><br><br><table width='400' border='0' align='center' cellpadding='0' cellspacing='1' bgcolor='#000000'>");
        Response.Write("<tr>");
        Response.Write("<td height='27' background='images/bif.gif' bgcolor='#FFFFFF'>");
        Response.Write("<font size='2'>" + head + "</font>");
        Response.Write("</td></tr>");
        Response.Write("<tr>");
        Response.Write("<td height='100' align='center' bgcolor='#FFFFFF'>");
        Response.Write("<font color='#FF0000' size='3'>" + body + "</font><br><br>");
        Response.Write("<font size='2'>3秒后将自动返回,如果您的浏览器没有自动跳转,<A href=" + url + ">请点击这里</a><font>");
        Response.Write("</td>");
        Response.Write("</tr>");
        Response.Write("</table>");
        Response.Write("<script>var url='" + url + "'; var hand=setTimeout('window.location=url;',3000)</script>");
        Response.End();

    }
    /// <summary>
    /// Treats a stored or posted value of "Mac" the same as empty. If the stored MAC is blank and
    /// the posted one is real, it saves the posted value and returns false. It returns true only
    /// when both are blank. A stored real MAC gives false with no change.
    /// </summary>
    private Boolean CheckMac()
    {
        //获得考请人信息
        Boolean rtn = false;
        user User1 = new user();
        DbFunction DB1 = new DbFunction();
        if (DB1.GetMac(User1.UserName).ToString() == string.Empty)
        {
            if (txtMACAddr.Value != "" && txtMACAddr.Value != "Mac")
            {
                DB1.UpDateMac(User1.UserName, txtMACAddr.Value);
            }
            else
            {
                rtn = true;
            }
        }
        if (DB1.GetMac(User1.UserName).ToString() == "Mac")
        {
            if (txtMACAddr.Value != "" && txtMACAddr.Value != "Mac")
            {
                DB1.UpDateMac(User1.UserName, txtMACAddr.Value);
            }
            else
            {
                rtn = true;
            }
        }
        return rtn;

    }
    protected void CheckTime_Click1(object sender, EventArgs e)
    {
        DbFunction DB1 = new DbFunction();
        user userinfo = new user();
        // CheckMac is false whenever the posted value is real, so this branch runs exactly when
        // txtMACAddr holds something other than "" or "Mac".
        if (!CheckMac() && txtMACAddr.Value != "Mac" && txtMACAddr.Value != "")
        {

            // On a first punch, CheckMac has just saved the posted value, so this comparison is
            // meant to pass.
            if (DB1.GetMac(userinfo.UserName) != txtMACAddr.Value) { ReaponseW("打卡失败", "你需要在你登记的计算机上打卡才有效!", "main.aspx"); return; }

            // A missing Type converts to 0; a non-numeric Type throws FormatException.
            if (DB1.IsOkTime(userinfo.UserName, Convert.ToInt16(Request.QueryString["Type"])) != true) { ReaponseW("打卡失败", "还没到上班时间,最早可提前30分钟打卡.!", "main.aspx"); return; }
            if (DB1.Set_sl_Data(userinfo.UserName, Convert.ToInt16(Request.QueryString["Type"])) != true) { ReaponseW("打卡失败", "你已经打过了哦!", "main.aspx"); return; }
            Response.Redirect("Main.aspx");
            return;
        }
        // Reached only when the posted MAC is blank or "Mac".
        ReaponseW("打卡失败", "你的机器禁用了ActiveX控件!", "main.aspx");
        return;
    }
}
