/*
 * Lets a user record a leave period for a chosen person. On the first request, Page_Load fills the
 * user dropdown from SL_user and shows the current date and time as a sample input format.
 * Button1_Click parses the two typed times, takes the selected user's name and id, and inserts one
 * SL_Leave row. On success it closes the browser window; any other failure shows an alert.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.OleDb;

public class CheckCard_Leave : System.Web.UI.Page
{

    protected System.Web.UI.HtmlControls.HtmlSelect Select1;
    protected System.Web.UI.HtmlControls.HtmlInputText  StTime;
    protected System.Web.UI.HtmlControls.HtmlInputText EndTime;
    protected System.Web.UI.HtmlControls.HtmlInputText Str;
    protected System.Web.UI.WebControls.Label Label1;
    protected System.Web.UI.WebControls.Button Button1;
    protected System.Web.UI.HtmlControls.HtmlForm Form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        // Binding runs only on the first request, so a postback keeps the user's dropdown
        // selection instead of rebuilding the list.
        if (IsPostBack)
            return;

        DbFunction dbase = new DbFunction();
        string sql = "SELECT * FROM SL_user";
        OleDbConnection conn =dbase.GetDbConn();
        DataTable dt = new DataTable();       
        OleDbDataAdapter objDataAdapter = new OleDbDataAdapter(sql, conn);
        objDataAdapter.Fill(dt); 
        conn.Close();
            Select1.DataSource = dt;
            Select1.DataTextField = "CName";
            Select1.DataValueField = "Uid";
            Select1.DataBind();
        // The sample uses the server's current culture, which is also what Convert.ToDateTime
        // below uses to parse the input.
        Label1.Text = "注意:日期请按以下格式输入"+System.DateTime.Now.ToShortDateString()+" "+System.DateTime.Now.ToShortTimeString();
    }
    protected void Button1_Click(object sender, EventArgs e)
    {
        try
        {
            // A time that cannot be parsed throws here, before any database work, and ends in the
            // alert below.
            DateTime ST = Convert.ToDateTime(StTime.Value);
            DateTime ET = Convert.ToDateTime(EndTime.Value);
            string UN = Select1.Items[Select1.SelectedIndex].Text;
            string UI = Select1.Items[Select1.SelectedIndex].Value;
            string Des = Str.Value;
            DbFunction dbase = new DbFunction();
            OleDbConnection conn =dbase.GetDbConn();
            // OleDb binds the ? placeholders by the order of the Add calls below, not by the
            // parameter names.
            string sqlstr="insert into SL_Leave (Uid,UName,Stime,Etime,Des) values (?,?,cdate(?),cdate(?),?)";

            OleDbCommand cmd = new OleDbCommand(sqlstr, conn);
            cmd.Parameters.AddWithValue("@Uid", (object)UI ?? DBNull.Value);
            cmd.Parameters.AddWithValue("@UName", (object)UN ?? DBNull.Value);
            cmd.Parameters.AddWithValue("@Stime", ST.ToString());
            cmd.Parameters.AddWithValue("@Etime", ET.ToString());
            cmd.Parameters.AddWithValue("@Des", (object)Des ?? DBNull.Value);
            cmd.ExecuteNonQuery();

            conn.Close();
            Response.Write("<script>window.close();</script>");
            // Response.End throws ThreadAbortException; it is rethrown below so the bare catch
            // does not write the error alert after a successful insert.
            Response.End();
        }
        catch (System.Threading.ThreadAbortException)
        {
            throw;
        }
        catch
        {
            // Any error except the abort lands here, including a failed insert or an empty user
            // list.
            Response.Write("<script>alert('登记不成功!你输入的日期格式有误?')</script>");
        }

    }

}
