/*
 * Handles the first, non-postback request by reading a numeric STATE and a CID value from the
 * query string and branching on STATE. Some codes update a state for each comma-separated id,
 * others store the raw CID text under a system-info key, and two codes pass each id to an update
 * object. The ClsPub connection is closed once the try block has been entered.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class File_setState : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    public string svn;
    public string dbn;
    public string SVn;
    public string DBn;
    public string psw;
    public string cid;
    /// <summary>
    /// Convert.ToInt16 returns 0 for a missing STATE, which selects the first branch. Non-numeric
    /// text throws before the try block starts.
    /// </summary>
    public short state;
    public int uid;
    public System.Data.SqlClient.SqlConnection tempDBcon;
    public ClsPub clpub;

    /// <summary>
    /// Shared by every iteration of the STATE 58 loop, and its CIDs value is overwritten for each
    /// id.
    /// </summary>
    ZaltaTro.ClTo_U.Cls_UpdateToBL cTobl = new ZaltaTro.ClTo_U.Cls_UpdateToBL();

    private void Page_Load(object sender, System.EventArgs e) {
        if (!this.Page.IsPostBack) {
            svn = Request.QueryString["SV"];
            dbn = Request.QueryString["DB"];
            SVn = ClsPub.SV;
            DBn = ClsPub.DB;
            clpub = new ClsPub();
            state = System.Convert.ToInt16(Request.QueryString["STATE"]);
            cid = Request.QueryString["CID"];
            uid = ClsPub.OperationUid;
            psw = ClsPub.Password;
            tempDBcon = clpub.cnQuatatix;
            try {
                // For example, CID "5,7" writes "5" and then "7", and calls UpdateState twice. A
                // null or non-numeric id throws, and the empty catch swallows the exception.
                if (state == 99 | state == 91 | state == 0 | state == 4) {
                    for (int i = 0; i < cid.Split(',').Length; i++) {
                        Response.Write(HttpUtility.HtmlEncode(cid.Split(',')[i]));
                        clpub.UpdateState(tempDBcon, uid, psw, state, Convert.ToInt32(cid.Split(',')[i]));
                    }
                } else if (state == 36) {
                    clpub.UpdateSysinfo(tempDBcon, "gBbsID", cid);
                } else if (state == 37) {
                    // The key is per user: uid 12 gives "g12".
                    clpub.UpdateSysinfo(tempDBcon, "g" + uid, cid);
                } else if (state == 38) {
                    clpub.UpdateSysinfo(tempDBcon, "gAID", cid);
                } else if (state == 39) {
                    clpub.UpdateSysinfo(tempDBcon, "gARCpreID", cid);
                } else if (state == 107) {
                    clpub.UpdateSysinfo(tempDBcon, "gSEND" + uid, cid);
                } else if (state == 108) {
                    clpub.UpdateSysinfo(tempDBcon, "gMyTXL" + uid, cid);
                } else if (state == 58) {
                    for (int i = 0; i < cid.Split(',').Length; i++) {
                        cTobl.CIDs = cid.Split(',')[i];
                        cTobl.UpdateToBL(ref tempDBcon);
                    }
                } else if (state == 57) {
                    ZaltaTro.ClTo_U.Cls_UpdateToFL cTofl = new ZaltaTro.ClTo_U.Cls_UpdateToFL();
                    for (int i = 0; i < cid.Split(',').Length; i++) {
                        cTofl.CIDs = cid.Split(',')[i];
                        cTofl.UpdateToFL(ref tempDBcon);
                    }
                }
            } catch {
            } finally {
                // Runs after any branch, including one whose exception was swallowed.
                tempDBcon.Close();
            }
        }
    }

    #region Web Form Designer generated code
    /// <summary>
    /// InitializeComponent attaches Page_Load before base.OnInit runs.
    /// </summary>
    override protected void OnInit(EventArgs e) {
        InitializeComponent();
        base.OnInit(e);
    }

    private void InitializeComponent() {
        this.Load += new System.EventHandler(this.Page_Load);
    }
    #endregion

}
