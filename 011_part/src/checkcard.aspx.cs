/*
 * Shows an attendance grid for ASP.NET: each user is listed against one chosen day, or one user's
 * punch records are listed for one month. On first load, Page_Load binds every user against today
 * and fills the user dropdown. Button1_ServerClick1 rebinds the grid either from GetSearch (user
 * and month) or from GetDate (a typed date). The grid binding may call helpers such as CheckTime,
 * GetDes and WeekDayOfCN for each row. Each of those helpers opens its own connection through
 * DbFunction, and every query method closes the connection after Fill.
 */
using System;
using System.Data;
using System.Data.OleDb;

public partial class CheckCard_CheckCard : System.Web.UI.Page
{
    #region Page Controls
    
    /// <summary>
    /// Cat_Name 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.Label Cat_Name;
    
    /// <summary>
    /// DataGrid1 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.DataGrid DataGrid1;
    
    /// <summary>
    /// Radio1 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlInputRadioButton Radio1;
    
    /// <summary>
    /// Select2 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlSelect Select2;
    
    /// <summary>
    /// Select1 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlSelect Select1;
    
    /// <summary>
    /// Radio2 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlInputRadioButton Radio2;
    
    /// <summary>
    /// Text1 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlInputText Text1;
    
    /// <summary>
    /// Button1 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlInputButton Button1;
    
    /// <summary>
    /// Form1 控件。
    /// </summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlForm Form1;

    #endregion

    private void Page_Load(object sender, System.EventArgs e)
    {
        if(!IsPostBack)
        {
            // The uid argument is passed as empty because this query returns all users regardless,
            // each stamped with today's date.
            bing(GetDate(DateTime.Now,""));
            // Fills the user dropdown only on first load; after that, postbacks keep Select2's
            // items through view state.
            SetUser();
            
        }        
    }

    /// <summary>
    /// Binds Select2 so each option shows CName and submits Uid, which the month search later uses
    /// as the user key.
    /// </summary>
    public void SetUser()
    {
        string Sql = "SELECT Uid,CName FROM SL_User";
        DbFunction DB = new DbFunction();
        OleDbConnection Conn = DB.GetDbConn();
        DataTable dt=new DataTable();
        OleDbDataAdapter oda=new OleDbDataAdapter(Sql,Conn);
        oda.Fill(dt);
        Conn.Close();
        Select2.DataSource=dt;
        Select2.DataTextField="CName";
        Select2.DataValueField="Uid";
        Select2.DataBind();
    }
    
    /// <summary>
    /// Returns every SL_User row ordered by Did, with an added CheckDate column set to MyData on
    /// each row, so the grid can render one line per user for that day.
    /// </summary>
    public DataTable GetDate(DateTime MyData,string Uid)
    {
        string Sql = "SELECT * FROM SL_User order by Did";
        DbFunction DB = new DbFunction();
        OleDbConnection Conn = DB.GetDbConn();
        DataSet ds=new DataSet();
        OleDbDataAdapter oda=new OleDbDataAdapter(Sql,Conn);
        oda.Fill(ds);
        Conn.Close();
        // The column must exist before the loop assigns it; on an empty user table the loop does
        // nothing and an empty table is returned.
        ds.Tables[0].Columns.Add("CheckDate",System.Type.GetType("System.DateTime"));
        for (int i=0;i<ds.Tables[0].Rows.Count;i++)
        {   
            ds.Tables[0].Rows[i]["CheckDate"]=MyData;
        }
        return ds.Tables[0];
    }

    public DataTable GetSearch(string MyData,string Uid)
    {
        // Tries the given month in the current year first.
        DataTable SearchData=GetSearch(System.DateTime.Now.Year.ToString(),MyData,Uid);
        if (SearchData.Rows.Count==0)
        {
            // If the current year has no rows for that month, the previous year is tried, so a
            // month that has not yet been recorded this year shows last year's data.
            SearchData=GetSearch(DateTime.Now.AddYears(-1).Year.ToString(),MyData,Uid);
        }        
        return SearchData;
    }

    public DataTable GetSearch(string MyYear,string MyData,string Uid)
    {
        // Builds a year-month-1 string, so year Y with month 3 becomes Y-3-1, which the query's
        // cdate turns into a date used only for its year and month.
        MyData=MyYear+'-'+MyData+"-1";
        string Sql = "SELECT SL_User.*,SL_Data.CheckDate FROM SL_Data,"+
            "SL_User WHERE SL_Data.Uid=SL_User.Uid and SL_Data.Uid=?"+
            "  and Year(CheckDate)=Year(cdate(?)) and month(CheckDate)=month(cdate(?))";
        DbFunction DB = new DbFunction();
        OleDbConnection Conn = DB.GetDbConn();
        DataTable DT=new DataTable();
        OleDbDataAdapter oda=new OleDbDataAdapter(Sql,Conn);
        // OleDb parameters are positional, so these three must stay in the order of the
        // placeholders: user id first, then the same date string twice.
        oda.SelectCommand.Parameters.AddWithValue("?",Uid ?? string.Empty);
        oda.SelectCommand.Parameters.AddWithValue("?",MyData);
        oda.SelectCommand.Parameters.AddWithValue("?",MyData);
        oda.Fill(DT);
        Conn.Close();
        return DT;
    }

    public void bing(DataTable Dt)
    {
        DataGrid1.DataSource=Dt;      
        DataGrid1.DataBind(); 
    }

    /// <summary>
    /// Maps the four template time names to SL_Data column names; any other name yields an empty
    /// string.
    /// </summary>
    public string chtimename(string TimeName) 
    { 
        switch(TimeName)
        {
            case "BeginT":
                return "BCheckTime";
            case "EndT":
                return "ECheckTime";
            case "BeginT2":
                return "BCheckTime2";
            case "EndT2":
                return "ECheckTime2";
            default:
                return "";
        }
    }
    
    /// <summary>
    /// Looks up a leave record in SL_Leave whose Stime falls on the same calendar day as Date for
    /// this user, comparing both sides formatted as year-month-day.
    /// </summary>
    public string GetDes(Object Uid,Object Date)
    {
        string S="SELECT * FROM SL_Leave WHERE (format(Stime,'yyyy-mm-dd')=format(cdate(?),'yyyy-mm-dd')) and  Uid=?";
        DataSet DS=new DataSet();
        DbFunction DB=new DbFunction();
        OleDbConnection Conn=DB.GetDbConn();
        OleDbDataAdapter oda=new OleDbDataAdapter(S,Conn);
        // The date is sent as a culture-formatted short date string, and the database's cdate
        // converts it back before formatting.
        oda.SelectCommand.Parameters.AddWithValue("?",System.Convert.ToDateTime(Date).ToShortDateString());
        oda.SelectCommand.Parameters.AddWithValue("?",System.Convert.ToString(Uid) ?? string.Empty);
        oda.Fill(DS);
        Conn.Close();
        // With no match, or a null Des in the first match, an empty string is returned; only the
        // first matching row is read.
        if (DS.Tables[0].Rows.Count==0)
        {
            return "";
        }
        else
        {
            if(System.Convert.IsDBNull(DS.Tables[0].Rows[0]["Des"]))
            { 
                return "";
            }
            else
            { 
                return DS.Tables[0].Rows[0]["Des"].ToString();
            }
        }
    }
    
    /// <summary>
    /// Returns the punch time for one user, day and slot, formatted as a short time, or an empty
    /// string when the date is empty, no row exists or the column is null.
    /// </summary>
    public string CheckTime(Object Uid,string TimeName,Object Date)
    {
        DbFunction Df=new DbFunction();
        if (Date.ToString()!=string.Empty)
        {
            string Sql="SELECT "+chtimename(TimeName)+" FROM SL_Data WHERE Uid=? and CheckDate=cdate(?)";
            DataSet DS=new DataSet();
            DbFunction DB=new DbFunction();
            OleDbConnection Conn=DB.GetDbConn();
            OleDbDataAdapter oda=new OleDbDataAdapter(Sql,Conn);
            oda.SelectCommand.Parameters.AddWithValue("?",System.Convert.ToString(Uid) ?? string.Empty);
            oda.SelectCommand.Parameters.AddWithValue("?",System.Convert.ToDateTime(Date).ToShortDateString());
            oda.Fill(DS);
            Conn.Close();
            if (DS.Tables[0].Rows.Count==0)
            {
                return "";
            }
            if (System.Convert.IsDBNull(DS.Tables[0].Rows[0][chtimename(TimeName)]))
            {
                return "";
            }
            else
            {
                DateTime MyDate=System.Convert.ToDateTime(DS.Tables[0].Rows[0][chtimename(TimeName)]);
                // The expected time comes from the "日班" shift setting for the same TimeName;
                // DateTime.Parse throws if that value cannot be parsed as a time.
                DateTime MyTime2=System.DateTime.Parse(Df.Get_WorkTime("日班",TimeName));
                TimeSpan MyTimeSpan=MyDate.TimeOfDay;
                TimeSpan MyTimeSpan2=MyTime2.TimeOfDay;
                // Tss is zero, so the Add calls below compare against the configured time
                // unchanged.
                TimeSpan Tss=new TimeSpan(0,0,0);
                if (TimeName=="BeginT"||TimeName=="BeginT2")
                {
                    // A start punch strictly before the configured time is shown plain; an equal
                    // or later time is wrapped in red.
                    if(MyTimeSpan.CompareTo(MyTimeSpan2.Add(Tss))<0)
                    { 
                        return MyDate.ToShortTimeString();
                    }
                    else
                    {
                        return "<font color='#CC0000'>"+MyDate.ToShortTimeString()+"</"+"font>";
                    }
                }
                else
                {
                    // An end punch strictly after the configured time is shown plain; an equal or
                    // earlier time is wrapped in red.
                    if(MyTimeSpan.CompareTo(MyTimeSpan2.Add(-Tss))>0)
                    { 
                        return MyDate.ToShortTimeString();
                    }
                    else
                    {
                        return "<font color='#CC0000'>"+MyDate.ToShortTimeString()+"</"+"font>";
                    }
                }   
            }
        }
        else
        {
            return "";
        }
        
    }
    
    public string WeekDayOfCN(Object dt)
    {
        // A DBNull value returns an empty string rather than throwing in ToDateTime.
        if(!System.Convert.IsDBNull(dt))
        {
            System.DateTime day=System.Convert.ToDateTime(dt);
            // DayOfWeek counts from Sunday as 0, which matches this array's order: a Monday gives
            // index 1 and returns 星期一.
            string[] WeekDayStr=new string[7]{"日","一","二","三","四","五","六"};
            return "星期"+WeekDayStr[System.Convert.ToInt32(day.DayOfWeek)];
        }
        else
        {
            return "";
        }
    }
         
    protected void Button1_ServerClick1(object sender, System.EventArgs e)
    {
        // Value "1" searches one user by month; any other choice treats Text1 as a date, and an
        // empty or unparsable value shows a message instead of searching.
        if(Request["RadioGroup"]=="1")
        {
            bing(GetSearch(Select1.Value,Select2.Value));
        }
        else
        {
            DateTime SearchDate;
            if (DateTime.TryParse(Text1.Value, out SearchDate))
            {
                // A valid date binds every user against that day, the same as the first-load view
                // but for the chosen date.
                bing(GetDate(SearchDate,""));
            }
            else
            {
                ClientScript.RegisterStartupScript(GetType(), "DateError", "alert('请输入有效的日期');", true);
            }
        }
    }

}
