/*
 * Shows leave records from SL_Leave in DataGrid1 for either a chosen month or a single day. The
 * button handler reads RadioGroup: "1" runs the month search on Select1, and any other value
 * parses Text1 as a date and runs the day search. Each search opens a connection from DbFunction,
 * fills a DataTable, closes the connection, and bing binds the table to the grid.
 */
using System.Data;
using System.Data.OleDb;
using System;

public partial class CheckCard_CheckLeave : System.Web.UI.Page
{
    #region 页面加载
    protected void Page_Load(object sender, System.EventArgs e)
    {
        
    }
    #endregion

    #region 数据绑定到DataGrid
    /// 功能: 数据绑定到DataGrid
    public void bing(DataTable Dt)
    {
        //将搜索出来的结果绑定到DataGrid
        DataGrid1.DataSource = Dt;
        DataGrid1.DataBind();        
    }  
    #endregion

    #region  搜索年 
    /// 功能: 搜索年 
    public DataTable GetSearch(string MyData)
    {
        // The previous year is queried only when the current year has no rows for that month.
        DataTable dt = GetSearch(DateTime.Now.Year.ToString(), MyData);
        if (dt.Rows.Count == 0)
        {
            dt = GetSearch(DateTime.Now.AddYears(-1).Year.ToString(), MyData);
        }
        return dt;
    }

    public DataTable GetSearch(string MyYear, string MyData)
    {
        string sql;
        // Builds a first-of-month text from year, month and 1; only its year and month are
        // compared.
        MyData = MyYear + "-" + MyData + "-1";
        sql = "SELECT * FROM SL_Leave WHERE Year(Stime)=Year(cdate(?)) and month(Stime)=month(cdate(?))";

        //连接数据库
        DbFunction dfc = new DbFunction();
        OleDbConnection conn = dfc.GetDbConn();

        DataTable dt = new DataTable();
        OleDbDataAdapter da = new OleDbDataAdapter(sql, conn);
        // OleDb parameters are positional, so the same value is added once for each ? placeholder.
        da.SelectCommand.Parameters.AddWithValue("?", MyData);
        da.SelectCommand.Parameters.AddWithValue("?", MyData);
        da.Fill(dt);

        conn.Close();
        return dt;
    }

    /// 功能: 搜索日期
    public DataTable GetDate(DateTime MyData)
    {
        string sql;
        // Year, month and day are compared separately, so the time of day in Stime is ignored.
        sql = "SELECT * FROM SL_Leave WHERE Year(Stime)=Year(cdate('" + MyData + "')) and month(Stime)=month(cdate('" + MyData + "')) and day(Stime)=day(cdate('" + MyData + "'))";

        //连接数据库
        DbFunction dfc = new DbFunction();
        OleDbConnection conn = dfc.GetDbConn();

        DataTable dt = new DataTable();
        OleDbDataAdapter da = new OleDbDataAdapter(sql, conn);
        da.Fill(dt);

        conn.Close();
        return dt;
    }
    #endregion

    #region  按钮搜索
    /// 功能: 按钮搜索
    protected void Button1_ServerClick(object sender, System.EventArgs e)
    {
        if (Request["RadioGroup"] == "1")
        {
            //搜索年
            this.bing(this.GetSearch(this.Select1.Value));
        }
        else
        {
            try
            {
                // A parse error from Convert.ToDateTime, or any error from GetDate, lands in the
                // catch, which writes a message and leaves the grid unbound.
                this.bing(this.GetDate(Convert.ToDateTime(this.Text1.Value)));
            }
            catch
            {
                Response.Write("日期输入不正确!");
            }
        }
    }

    #endregion

   
} 
