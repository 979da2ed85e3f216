/*
 * Shows the current user's punch records for today and sends them to Check.aspx to punch in or
 * out. Page_Load turns off caching, binds the DataList only on the first request through
 * Bing_Data, and shows two admin links. CName, CDate, CTime and CheckTime are public helpers that
 * turn raw values into display text.
 */
using System;
using System.Data;

public partial class CheckCard_Main : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Refreshed on every request, postbacks included, so the hidden field holds this request's
        // server time.
        Time.Value = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString();
        Response.Buffer = true;
        // These headers tell the browser and proxies not to cache the page, so a reload shows new
        // punches.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1);
        Response.Expires = 0;
        Response.CacheControl = "No-Cache";
        Response.AddHeader("Pragma", "No-Cache");
        DbFunction df = new DbFunction();
        // If the dialog is cancelled, the handler returns false and no postback happens.
        LinkButtonIN.Attributes.Add("onclick", "return confirm('你确定要打卡吗?')");
        LinkButtonOUT.Attributes.Add("onclick", "return confirm('你确定要打卡吗?')");
        // Postbacks redirect at once, so binding on the first request is enough.
        if (!this.Page.IsPostBack)
        {
            Bing_Data();
        }
        
        // Both links start hidden and appear if either admin check passes.
        HyperLink1.Visible = false;
        HyperLink2.Visible = false;
        GARRAVEXLibrary.GARRAVEX_UserConn admin = new GARRAVEXLibrary.GARRAVEX_UserConn();
        user user1 = new user();
        if (user1.Admin)
        {
            HyperLink1.Visible = true;
            HyperLink2.Visible = true;
        }
        if (admin.U_IsAdmin())
        {
            HyperLink2.Visible = true;
            HyperLink1.Visible = true;
        }
    }
    public string CName(Object Name)
    {
        DbFunction df = new DbFunction();
        return df.GetCName(Name.ToString());
    }
    public string CDate(Object Date)
    {
        return DateTime.Parse(Date.ToString()).ToLongDateString();
    }
    public string CTime(Object Date)
    {
        if (Date.ToString() != string.Empty)
            return DateTime.Parse(Date.ToString()).ToLongTimeString();
        return "无记录";
    }
    public string CheckTime(Object Date,string TimeName)
    {
        DbFunction df = new DbFunction();
       
        if (Date.ToString() != string.Empty)
        {
            DateTime paramTime = DateTime.Parse(Date.ToString());
            DateTime beginTime = DateTime.Parse(df.Get_WorkTime("日班",TimeName));
           
            TimeSpan paramTimeOfDay = paramTime.TimeOfDay;
            TimeSpan beginTimeOfDay = beginTime.TimeOfDay;
            TimeSpan ts = new TimeSpan(0,0,0);
            if (TimeName == "BeginT" || TimeName =="BeginT2")
            {
                // The test is strict, so a punch at exactly the shift time counts as late: with a
                // start of 09:00, 08:59 is on time and 09:00 is late.
                if (paramTimeOfDay.CompareTo(beginTimeOfDay.Add(ts)) < 0)
                    return "准点";
                return "<font color='#CC0000'>迟到</font>"; 
            }
            else
            {
                if (paramTimeOfDay.CompareTo(beginTimeOfDay.Add(-ts)) > 0)
                    return "准点";
                return "<font color='#CC0000'>早退</font>"; 
            }
        }
        return "无记录";
    }
    public void Bing_Data()
    {
        DbFunction df = new DbFunction();
        DataTable dt = new DataTable();
        user user1 = new user();
        dt = df.Get_sl_Data(DateTime.Now,user1.UserName);

        DataList1.DataSource = dt;
        DataList1.DataBind();
    }
    protected void LinkButtonIN_Click(object sender, EventArgs e)
    {
        // type=0 means punch in and type=1 means punch out.
        Response.Redirect("Check.aspx?type=0");
    }
    protected void LinkButtonOUT_Click(object sender, EventArgs e)
    {
        Response.Redirect("Check.aspx?type=1");
    }
}
