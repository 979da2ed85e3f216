/*
 * Keeps a session list of users, stored as "id|name" strings under Session["ArrayUsers"], and
 * shows it in two user trees. On each load, LoadSelUsr looks up every listed name through
 * Cls_GetUsers and merges the results into the table for UserTree1. For action "upd" with no
 * session list, it first fills the list from the channel's members. Button1 adds the checked users
 * to the list and Button2 removes one, and both redirect so the next load rebuilds the tree from
 * the changed list.
 */
using System;
using System.Data;
using System.Collections;

using Chat.ChatCls;
/// <summary>
/// The session marker interface is needed because every handler reads and writes
/// Session["ArrayUsers"].
/// </summary>
public class Chat_LimitUser : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected System.Web.UI.HtmlControls.HtmlInputText USR_Seled;
    protected System.Web.UI.HtmlControls.HtmlInputText USR_Alt;
    protected Control_UserTree_UserTree UserTree1;
    protected System.Web.UI.HtmlControls.HtmlInputHidden CName;
    protected System.Web.UI.HtmlControls.HtmlInputButton Button1;
    protected System.Web.UI.HtmlControls.HtmlInputButton Button2;
    protected System.Web.UI.HtmlControls.HtmlInputHidden UsrId;
    protected Control_UserTree_UserTree UserTree2;
    protected System.Web.UI.HtmlControls.HtmlForm from1;

    private void InitializeComponent()
    {
        this.Load += new System.EventHandler(this.Page_Load);
    }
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
    protected override void OnInit(System.EventArgs e)
    {
        InitializeComponent();
        base.OnInit(e);
    }
    protected void Page_Load(object sender, System.EventArgs e)
    {

        // Page_Load also runs on postbacks before the button handlers, so the tree shows the list
        // as it was before the click; the redirect in each handler then reloads the page with the
        // updated list.
        UserTree1._UserDt = LoadSelUsr();
        UserTree1._OneSelect = true;
        UserTree1._Onclick = "setUid(this);ClickItem(this)";

        UserTree2._FindUser = false;
        UserTree2._OneSelect = false;
        UserTree2._Onclick = "setName(this);ClickItem(this)";
        
    }

    DataTable LoadSelUsr()
    {
        DataTable dt = new DataTable();
        // The action parameter must be present, since ToString is called on it directly; a missing
        // Mid converts to 0.
        string action = Request.QueryString["action"].ToString();
        int mid = Convert.ToInt32(Request.QueryString["Mid"]);

        String Name = "";
        int uid = 0;
        ClsPub cp = new ClsPub();
        System.Data.SqlClient.SqlConnection cn = cp.cnQuatatix;

        DataTable _dt = null;
        DBBox db = DBBox.GetInstance();
        ZaltaTro.ClTo_G.Cls_GetUsers cgu = new ZaltaTro.ClTo_G.Cls_GetUsers();

        if (action == "add")
        {//新建频道
            if (Session["ArrayUsers"] != null)
            {
                ArrayList al = (ArrayList)Session["ArrayUsers"];

                foreach (string s in al)
                {
                    // Each entry must contain a '|'. For "12|Li" the lookup uses only "Li", and
                    // the id part is ignored here.
                    string[] str = s.Split('|');
                    Name = str[1];
                    cgu.Mode = 0;
                    cgu.Name = Name;
                    _dt = cgu.GetUsers(ref cn);
                    if (_dt != null)
                    {
                        // A lookup that returns null is skipped; every other result is appended to
                        // the combined table.
                        dt.Merge(_dt);
                    }
                }
            }
        }
        else if (action == "upd")
        {//编辑频道设置
            //根据Session 里的用户 
            if (Session["ArrayUsers"] != null)
            {
                ArrayList al = (ArrayList)Session["ArrayUsers"];

                foreach (string s in al)
                {
                    string[] str = s.Split('|');
                    Name = str[1];
                    cgu.Mode = 0;
                    cgu.Name = Name;
                    _dt = cgu.GetUsers(ref cn);
                    if (_dt != null)
                    {
                        dt.Merge(_dt);
                    }
                }
            }
            else
            {
                //根据 频道 读取用户
                try
                {
                    // Any exception while reading the members is swallowed, so the method returns
                    // whatever rows were merged before the failure.
                    DataView dv = (DataView)db.dvMemberList(mid);
                    ArrayList arr = new ArrayList();

                    foreach (DataRowView drv in dv)
                    {
                        Name = ChatUtility.strNotNullValue(drv["MCName"]);
                        uid = ChatUtility.intNotNullValue(drv["MUID"]);
                        // This builds the same "uid|name" form the buttons use, so Button2's
                        // Remove can match these entries later.
                        arr.Add(uid + "|" + Name);
                        cgu.Mode = 0;
                        cgu.Name = Name;
                        _dt = cgu.GetUsers(ref cn);
                        if (_dt != null)
                        {
                            dt.Merge(_dt);
                        }
                    }
                    // An empty channel leaves the session unset, so the next load queries the
                    // members again.
                    if (arr.Count != 0)
                        Session["ArrayUsers"] = arr;
                }
                catch
                {
                }
                finally
                {
                    cn.Close();
                }
            }
        }

        // Closing a SqlConnection that is already closed does nothing.
        cn.Close();
        return dt;
    }

    protected void Button1_ServerClick1(object sender, System.EventArgs e)
    {
        string sid = ChatUtility.strNotNullValue(Request.Form["ckb"]);
        string CName = ChatUtility.strNotNullValue(Request.Form["CName"]);
        // ckb and CName are parallel comma-separated lists paired by index, so CName needs at
        // least as many entries as ckb.
        string[] id = sid.Split(',');
        string[] name = CName.Split(',');

        ArrayList arr = null;
        string a;
        a = "";
        if (Session["ArrayUsers"] != null)
        {
            arr = (ArrayList)Session["ArrayUsers"];
            for (int i = 0; i < id.Length; i++)
            {
                a = id[i] + "|" + name[i];
                // Duplicates are detected by exact string match, against both existing entries and
                // earlier ones from this same post.
                if (arr.IndexOf(a) == -1)
                    arr.Add(a);
            }
        }
        else
        {
            arr = new ArrayList();
            for (int i = 0; i < id.Length; i++)
            {
                a = id[i] + "|" + name[i];
                if (arr.IndexOf(a) == -1)
                    arr.Add(a);
            }
        }
        Session["ArrayUsers"] = arr;
        // Redirecting to the same URL turns the postback into a fresh GET, so a refresh does not
        // post the form again.
        Response.Redirect(Request.RawUrl);

    }
    protected void Button2_ServerClick(object sender, System.EventArgs e)
    {
        string sid = ChatUtility.strNotNullValue(Request.Form["UsrId"]);
        string CName = ChatUtility.strNotNullValue(Request.Form["CName"]);

        ArrayList arr = (ArrayList)Session["ArrayUsers"];

            if (arr != null)
                arr.Remove(sid + "|" + CName);
      

        Response.Redirect(Request.RawUrl);
    }
}
