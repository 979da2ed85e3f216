/*
 * Serves a selection dialog whose list of choices depends on the "type" query value: "purpose"
 * binds purpose rows and shows Button1, while "effect" binds effect rows and shows Button2. Each
 * load fills RadioButtonList1 from a DataTable view, wires client show/hide handlers for the
 * free-text box, and sets the prompt text. On a button click the page writes a script that sets
 * window.returnValue and closes the window. Only purpose mode stores the last choice in a cookie
 * and restores it on load.
 */
using System;
using System.Data;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using ZaltaTro;
using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_G;

public class MisFrame_PETotal : System.Web.UI.Page
{
    protected System.Web.UI.HtmlControls.HtmlGenericControl opr_tip;
    protected System.Web.UI.WebControls.RadioButtonList RadioButtonList1;
    protected System.Web.UI.HtmlControls.HtmlInputText Text_OtherInfo;
    protected System.Web.UI.HtmlControls.HtmlGenericControl othertips;
    protected System.Web.UI.HtmlControls.HtmlGenericControl div_othertext;
    protected System.Web.UI.WebControls.Button Button1;
    protected System.Web.UI.WebControls.Button Button2;
    protected System.Web.UI.HtmlControls.HtmlForm form1;

    /// <summary>
    /// No IsPostBack check, so the list is rebound and its selection reset on every request,
    /// postbacks included.
    /// </summary>
    protected void Page_Load(object sender, EventArgs e)
    {
        
        SetPageNoCache();

        if (Request.QueryString["type"] == "purpose")
        {
            PurposeLoad();
            Button2.Visible = false;
        }
        else if (Request.QueryString["type"] == "effect")
        {
            EffectLoad();
            Button1.Visible = false;
        }
    }

    /// <summary>
    /// 设置本页不缓存
    /// </summary>
    protected void SetPageNoCache()
    {
        // An expiry in the past plus no-cache headers makes the browser refetch the dialog each
        // time instead of showing a stale selection.
        Response.Buffer = true;
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1);
        Response.Expires = 0;
        Response.CacheControl = "No-Cache";
        Response.AddHeader("Pragma", "No-Cache");
    }

    protected void PurposeLoad()
    {

        RadioButtonList1.DataSource = GetLPurpose();
        RadioButtonList1.DataTextField = "LPName";
        RadioButtonList1.DataValueField = "LPID";
        RadioButtonList1.DataBind();

        // Defaults to the first row; a cookie value that matches no item leaves this default in
        // place.
        RadioButtonList1.SelectedIndex = 0;
        foreach (ListItem li in RadioButtonList1.Items)
        {
            // The item whose text is "其他" reveals the free-text box when clicked; every other item
            // hides it.
            if (li.Text == "其他")
            {
                li.Attributes.Add("onclick", "showothertext();");
            }
            else
            {
                li.Attributes.Add("onclick", "hideothertext();");
            }
        }
        string cookievalue = getCookie("lpurpose");
        if (cookievalue != String.Empty)
        {
            foreach (ListItem li in RadioButtonList1.Items)
            {
                if (li.Value == cookievalue)
                {
                    li.Selected = true;
                    if (li.Text == "其他")
                    {
                        // Client onclick handlers do not run on load, so a remembered "其他" choice
                        // has to make the text box visible here.
                        this.div_othertext.Style.Add("visibility", "visible");
                    }
                    break;
                }
            }
        }

        opr_tip.InnerText = "本次使用用途";
    }
    protected void EffectLoad()
    {

        RadioButtonList1.DataSource = GetLEffect();
        RadioButtonList1.DataTextField = "LEName";
        RadioButtonList1.DataValueField = "LEID";
        RadioButtonList1.DataBind();

        RadioButtonList1.SelectedIndex = 0;
        foreach (ListItem li in RadioButtonList1.Items)
        {
            if (li.Text == "其他")
            {
                li.Attributes.Add("onclick", "showothertext();");
            }
            else
            {
                li.Attributes.Add("onclick", "hideothertext();");
            }
        }
        opr_tip.InnerText = "本次使用目的";
    }

    protected System.Collections.ICollection GetLPurpose()
    {
        Cls_GetLPurpose clsLP = new Cls_GetLPurpose();
        GARRAVEX.UserConn.UserConn user = new GARRAVEX.UserConn.UserConn();
        // The connection created here is replaced by the one returned from GetSqlDBconn on the
        // next line.
        System.Data.SqlClient.SqlConnection con = new System.Data.SqlClient.SqlConnection();
        con = user.GetSqlDBconn();

        clsLP.OperationUid = user.UserUID;
        clsLP.Password = user.UserPsw;

        System.Data.DataTable dtLP = clsLP.GetLPurpose(ref con);

        // The DataTable is already filled in memory, so the view returned below stays usable after
        // the connection closes.
        con.Close();//close conn

        return dtLP.DefaultView;
    }
    protected System.Collections.ICollection GetLEffect()
    {
        Cls_GetLEffect clsLP = new Cls_GetLEffect();
        GARRAVEX.UserConn.UserConn user = new GARRAVEX.UserConn.UserConn();
        System.Data.SqlClient.SqlConnection con = new System.Data.SqlClient.SqlConnection();
        con = user.GetSqlDBconn();

        clsLP.OperationUid = user.UserUID;
        clsLP.Password = user.UserPsw;

        System.Data.DataTable dtLP = clsLP.GetLEffect(ref con);

        con.Close();//close conn

        return dtLP.DefaultView;
    }

    protected void Button1_Click(object sender, EventArgs e)
    {
        // Reads the raw posted value because Page_Load has already rebound the control;
        // Convert.ToInt16 turns a missing value into 0, so "3" gives "3" and null gives "0".
        string selectedItem = Convert.ToInt16(Request["RadioButtonList1"]).ToString();
        setCookie("lpurpose", selectedItem, 999);

        // The last list item is treated as the free-text choice, and the typed text is appended
        // only when that item was picked.
        int i = RadioButtonList1.Items.Count - 1;
        if (RadioButtonList1.Items[i].Value == selectedItem)
        {
            string OtherInfo = Request["Text_OtherInfo"];
            // The result has the form "id,text", for example "5,abc" when item 5 is last, or "5,"
            // otherwise; the text is JavaScript-encoded before it goes inside the quoted script
            // literal.
            selectedItem = selectedItem + "," + HttpUtility.JavaScriptStringEncode(OtherInfo);
        }
        else
        {
            selectedItem = selectedItem + ",";
        }


        Response.Write(" <script  language=javascript >window.returnValue=" + "'" + selectedItem + "'" + ";self.close(); </script>");

    }
    protected void Button2_Click(object sender, EventArgs e)
    {
        // Unlike purpose mode, no cookie is written here.
        string selectedItem = Convert.ToInt16(Request["RadioButtonList1"]).ToString();
        int i = RadioButtonList1.Items.Count - 1;
        if (RadioButtonList1.Items[i].Value == selectedItem)
        {
            string OtherInfo = Request["Text_OtherInfo"];
            LoginInfo clsLI = new LoginInfo();
            // When the last item is chosen, the typed text goes to LPEOther here and is not part
            // of the returned value.
            clsLI.LPEOther("", OtherInfo);
        }

        // Effect mode returns the bare numeric id, unquoted.
        Response.Write(" <script  language=javascript >window.returnValue=" + selectedItem + ";self.close(); </script>");
    }
    #region cookie操作
    /// <summary>
    /// Returns false instead of throwing if building or adding the cookie fails; iDay is counted
    /// from now.
    /// </summary>
    public bool setCookie(string strName, string strValue, int iDay)
    {
        try
        {
            HttpCookie cookie = new HttpCookie(strName);
            cookie.Expires = DateTime.Now.AddDays(iDay);
            cookie.Value = strValue;
            HttpContext.Current.Response.Cookies.Add(cookie);
            return true;
        }
        catch
        {
            return false;
        }
    }
    /// <summary>
    /// Gives an empty string when the cookie is absent, which PurposeLoad treats as no saved
    /// choice.
    /// </summary>
    public string getCookie(string strName)
    {
        HttpCookie cookie = HttpContext.Current.Request.Cookies[strName];
        if (cookie != null)
        {
            return cookie.Value.ToString();
        }
        else
        {
            return string.Empty;
        }
    }
    #endregion
}
