/*
 * Writes a line break and the text of ClsPub.cUserBBSID into the response when the page loads;
 * Profile and ApplicationInstance only cast the current context's members to typed views.
 */
using System;

public class ProcessMail_Test2 : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    public ProcessMail_Test2()
    {
        // Subscribing here is what makes Page_Load run on each load of the page.
        this.Load += new System.EventHandler(Page_Load);
    }

    protected System.Web.Profile.DefaultProfile Profile {
        get {
            return ((System.Web.Profile.DefaultProfile)(Context.Profile));
        }
    }
    
    protected ASP.global_asax ApplicationInstance {
        get {
            return ((ASP.global_asax)(Context.ApplicationInstance));
        }
    }
    
    protected void Page_Load(object sender, System.EventArgs e)
    {
        Response.Write("<br>" + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(ClsPub.cUserBBSID));
    }
}
