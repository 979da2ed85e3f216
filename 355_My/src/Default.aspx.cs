/// <summary>
/// Serves a static HTML fragment as a page. The first comma-separated piece of the PageName query
/// value is used, or NoPage when that value is absent or empty; .html is appended and the file is
/// looked up under the application's physical root. If the resolved path stays inside that root and
/// the file exists, its markup is parsed into controls, added to the page, and the page is then
/// passed to the skin object. Otherwise an error line naming the attempted path is written.
/// </summary>
public class Web_DotNetPage_Default : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{

    public Web_DotNetPage_Default()
    {
        this.Load += new System.EventHandler(Page_Load);
    }

    protected new System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }

    protected new System.Web.HttpApplication ApplicationInstance
    {
        get
        {
            return this.Context.ApplicationInstance;
        }
    }

    protected void Page_Load(object sender, System.EventArgs e)
    {
        ASClass.Skin obSkin = new ASClass.Skin();
        string strPath = null;
        string strPageName = null;

        strPageName = "NoPage";
        if (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(Request.QueryString["PageName"], "", false) != 0)
        {
            strPageName = Microsoft.VisualBasic.Strings.Split(Request.QueryString["PageName"], ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)[0];
        }

        strPageName = strPageName + ".html";
        strPath = System.Web.HttpContext.Current.Request.PhysicalApplicationPath;
        // Resolving both paths with GetFullPath keeps names such as ..\x from reaching files
        // outside the root, and the prefix comparison ignores case.
        if (System.IO.Path.GetFullPath(System.IO.Path.Combine(strPath, strPageName)).StartsWith(System.IO.Path.GetFullPath(strPath), System.StringComparison.OrdinalIgnoreCase) && System.IO.File.Exists(System.IO.Path.Combine(strPath, strPageName)))
        {
            System.Web.UI.Control objControl = null;
            System.IO.StreamReader objSR = System.IO.File.OpenText(System.IO.Path.Combine(strPath, strPageName));
            try { objControl = ParseControl(objSR.ReadToEnd()); }
            finally { objSR.Close(); }
            this.Controls.Add(objControl);
            System.Web.UI.Page objPage = this;
            obSkin.AddControl(ref objPage);
        }
        else
        {
            Response.Write("Error:找到指定的文件!<br>文件路径:" + System.IO.Path.Combine(strPath, strPageName));
        }
    }
}
