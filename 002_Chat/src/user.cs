/*
 * Page base class that keeps the user name, password and admin flag in session keys prefixed C_.
 */
using System.Web;
using System.Security.Principal;

public class user:System.Web.UI.Page
{
    public  string UserName
    {
        set
        {
            HttpContext.Current.Session["C_UserName"] = value;
        }
        get
        {
            return HttpContext.Current.Session["C_UserName"].ToString();
        }
    }
    public string UserPsw
    {
        set
        {
            HttpContext.Current.Session["C_UserPsw"] = value;
        }
        get
        {
            return HttpContext.Current.Session["C_UserPsw"].ToString();
        }
    }

    public  bool Admin
    {
        set
        {
            HttpContext.Current.Session["C_Admin"] = value;
        }
        get
        {
            
            // Each read queries the database through IsAdmin for the current UserName.
            DbFunction db = new DbFunction();
            return db.IsAdmin(UserName);
        }
    }
}
