/*
 * Handles a login form post: the click handler reads the name and password fields, checks them
 * through DbFunction and, when the checkbox is ticked, also requires IsAdmin before marking the
 * user object as admin. On success it redirects to main.aspx; on failure ReaponseW writes a
 * message table and a script that returns to Login.aspx after three seconds.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

/// <summary>
///登录验证页面
/// </summary>
public class CheckCard_Login : System.Web.UI.Page
{
    protected HtmlInputText Text1;
    protected HtmlInputPassword Text2;
    protected HtmlInputCheckBox Checkbox1;
    protected HtmlInputButton Button1;
    protected HtmlForm Form1;

    protected void Page_Load(object sender, System.EventArgs e)
    {
    }

    protected void Button1_ServerClick(object sender, System.EventArgs e)
    {

        
        DbFunction sqlHelper = new DbFunction();
        user u = new user();

        //获得用户名和密码
        string userName = this.Text1.Value;
        string password = this.Text2.Value;

        //检测用户名和密码是否正确
        if (sqlHelper.CheckName(userName, password))
        {
            // A ticked Checkbox1 asks for an administrator login; unticked, the user is marked
            // non-admin without an IsAdmin query.
            if (this.Checkbox1.Checked)
            {
                //检测该用户是否是管理员
                if (sqlHelper.IsAdmin(userName))//如果该用户是管理员                  
                {
                    u.Admin = true;
                }
                else
                    ReaponseW("登录失败", "你不是管理员", "Login.aspx");
            }
            else
            {
                u.Admin = false;
                         
            }

            u.UserName = userName;
            u.UserPsw = password;


            // Reached only after a valid name and password, and for admin requests only when
            // IsAdmin passed.
            Response.Redirect("main.aspx");
        }
        else
        {
            ReaponseW("登录失败", "用户名密码不正确", "Login.aspx");
        }

    }
    /// <summary>
    /// The url value is used twice, as the link target and as the script's redirect after 3000 ms.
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
        // Ends the response so nothing after the call, including the caller's remaining code,
        // runs.
        Response.End();

    }
}
