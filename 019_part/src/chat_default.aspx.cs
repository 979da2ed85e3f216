/*
 * Sets up a chat page on each load: it turns off browser and proxy caching, records the current
 * user id, asks the database whether the operator is an admin, and shows or hides the
 * category-picture row according to the user's configuration. OnInit attaches Page_Load to the
 * Load event.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public class Chat_Default : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    public int RoomID;
    public int ChaterUID;
    public bool IsAdmin;

    protected System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return (System.Web.Profile.DefaultProfile)this.Context.Profile;
        }
    }
    protected ASP.global_asax ApplicationInstance
    {
        get
        {
            return (ASP.global_asax)this.Context.ApplicationInstance;
        }
    }

    protected void Page_Load(object sender, System.EventArgs e)
    {
        Response.Buffer = true;
        // A past absolute expiry plus the no-cache headers makes browsers fetch the page again on
        // every visit.
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1);
        Response.Expires = 0;
        Response.CacheControl = "No-Cache";
        Response.AddHeader("Pragma", "No-Cache");
        ChaterUID = ClsPub.curUID;

        GARRAVEXLibrary.UserConfig Conf = new GARRAVEXLibrary.UserConfig(); 

        ClsPub clsPub = new ClsPub();
        System.Data.SqlClient.SqlConnection cnQuatatix = clsPub.cnQuatatix;
        
        try
        {
            // Only a result of exactly 1 counts as admin; any other value gives false.
            IsAdmin = clsPub.IsAdmin(cnQuatatix, ClsPub.OperationUid, ClsPub.Password) == 1;
        }
        finally
        {
            // The finally block closes the connection even if the admin check throws.
            if (cnQuatatix != null) cnQuatatix.Close();
        }

        if (Conf.CategoryPic == false)
        {
            CategoryPicTR.Style.Add("display", "none");
        }
        else
        {
            // An empty display value clears the "none" and restores the row's default display.
            CategoryPicTR.Style.Add("display", "");
        }        
    }
    override protected void OnInit(EventArgs e)
    {
        // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        InitializeComponent();
        // InitializeComponent runs first, so the Load handler is attached before Load fires.
        base.OnInit(e);
    }
    
    /// <summary>
    /// 设计器支持所需的方法 - 不要使用代码编辑器修改
    /// 此方法的内容。
    /// </summary>
    private void InitializeComponent()
    {

        this.Load += new System.EventHandler(this.Page_Load);
        Response.Cache.SetNoStore();
    }
    
    /// <summary>
    /// ASP.NET assigns these fields from the markup controls with matching ids.
    /// </summary>
    protected System.Web.UI.HtmlControls.HtmlTableRow CategoryPicTR;
    protected System.Web.UI.HtmlControls.HtmlGenericControl chatbuffer;
    
    protected System.Web.UI.HtmlControls.HtmlTable mltable;
    protected System.Web.UI.HtmlControls.HtmlGenericControl userlist;
    
    protected System.Web.UI.HtmlControls.HtmlTable ultable;
    protected System.Web.UI.HtmlControls.HtmlGenericControl IFTEXTAREA;
    
}
