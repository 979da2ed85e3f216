/*
 * Writes the value of ClsPub.RoleUsr as text when the page loads, and nothing else.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public class Text_Default2 : System.Web.UI.Page
{
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        Response.Write("Role_Usr=" + ClsPub.RoleUsr);
        // Ending the response here stops the page's form markup from being rendered after the
        // text.
        Response.End();
    }
}
