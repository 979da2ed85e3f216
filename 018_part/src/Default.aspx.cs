/*
 * Page_Load fills three public fields for the page to read: the current user ID, a random
 * non-negative session number, and a flag from system parameter "gAllNet". GetUID gets and closes
 * a connection, then returns ClsPub.curUID; gIsQUATATIX compares the parameter with a fixed text.
 */
using System;
using System.Data;
using System.Security.Cryptography;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.SqlClient;
using GARRAVEX.UserConn;
using System.Web.SessionState;
using GARRAVEX.System;

public partial class ChatNew_js_Default : System.Web.UI.Page, IRequiresSessionState
{

    public string uid;
    public string session;
    public bool IsQUATATIX;

    protected void Page_Load(Object sender, EventArgs e)
    {
        uid = Convert.ToString(GetUID());
        byte[] randomBytes = new byte[4];
        using (RNGCryptoServiceProvider myrand = new RNGCryptoServiceProvider())
        {
            myrand.GetBytes(randomBytes);
        }
        // Masking with int.MaxValue clears the sign bit, so the value lies in 0..2147483647; bytes
        // reading as -5 become 2147483643.
        session = Convert.ToString(BitConverter.ToInt32(randomBytes, 0) & int.MaxValue);
        IsQUATATIX = gIsQUATATIX("gAllNet");

    }


    private int GetUID()
    {
        UserConn Conn = new UserConn();
        SqlConnection myGARRAVEX = Conn.GetSqlDBconn(ClsPub.curSV, ClsPub.curDB);
         // The ID comes from ClsPub.curUID, not from the connection.
         int m_UID=ClsPub.curUID;
         myGARRAVEX.Close();
        return m_UID;
    }

    public bool gIsQUATATIX(string InfoName)
    {
        GARRAVEX.System.GetQuatatix_Sys Sysrtn = new GetQuatatix_Sys();
        string rtn = Sysrtn.GetSysPara(InfoName);
        // Only an exact match gives true; any other value, empty included, gives false.
        if (rtn == "示例软件公司")
        {
            rtn = "True";
        }
        else
        {
            rtn = "False";
        }
        return Convert.ToBoolean(rtn);
    }
}
