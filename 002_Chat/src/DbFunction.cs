/*
 * Stores users and records daily attendance punches in an Access database opened through Jet OLE
 * DB. The database path comes from an appSettings entry in a config file under the application
 * folder. Each method that queries opens its own connection through GetDbConn and closes it before
 * returning. A punch runs IsOkTime or Set_sl_Data: these read four shift boundaries via
 * Get_WorkTime, pick one of four timestamp columns for the current time, test it with Isnull and
 * write it with UpDataTime. Isnull and UpDataTime both go through Bind_Data, so an SL_Data row for
 * the user and day exists before any column is written.
 */
using System;
using System.Web;
using System.Xml;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Data.OleDb;

public class DbFunction
{
   public DbFunction()
	{
	}
  

     //返回与数据库的连接
    public  OleDbConnection GetDbConn()
    {
        // Appends the DbPath setting straight onto the application's physical folder path, so the
        // setting has to be a path relative to that folder.
        string cntString =
            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" +
            HttpContext.Current.Request.PhysicalApplicationPath +
            ReadXMLConfig("DbPath");
        OleDbConnection cnt = new OleDbConnection(cntString);
        // Any failure to open is swallowed here, and the method returns null instead of throwing.
        try
        {
            cnt.Open();
            return cnt;
        }
        catch
        {
            return null;
        }
    }
    //判断是否存在,并登陆
    public  bool CheckName(string Name, string Psw)
    {
        // Looks up the user by uid and succeeds only when the first matching row's sPwd text
        // equals Psw exactly, case included. An unknown user gives false, and a null Name is sent
        // as an empty uid.
        string str = "SELECT * FROM SL_user WHERE uid=@uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@uid", Name ?? string.Empty);
        myAdapter.Fill(mydata);
        // GetDbConn returns an already open connection, and Fill leaves an open connection open,
        // so it has to be closed explicitly here.
        conn.Close();
        if (mydata.Rows.Count != 0)
        {
            if (mydata.Rows[0]["sPwd"].ToString() == Psw)
            {
                return true;
            }
            else
            {
                return false;
            }
        }
        else
        {
            return false;
        }
    }

    public bool IsAdmin(string Name)
    {
        string str = "SELECT * FROM SL_user WHERE uid=@uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@uid", Name ?? string.Empty);
        myAdapter.Fill(mydata);
        conn.Close();
        if (mydata.Rows.Count != 0)
        {
            // The IsAdmin column is unboxed straight to bool, so it must hold a Yes/No value; a
            // DBNull there throws InvalidCastException.
            if ((bool)mydata.Rows[0]["IsAdmin"])
            {
                return true;
            }
            else
            {
                return false;
            }
        }
        else
        {
            return false;
        }
    }

    public string GetMac(string Name)
    {
        string str = "SELECT * FROM SL_User WHERE Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Name ?? string.Empty);
        myAdapter.Fill(mydata);
        conn.Close();
        if (mydata.Rows.Count != 0)
        {
            // ToString turns a DBNull Mac into an empty string, so a user with no stored Mac gives
            // an empty string while an unknown user gives null.
            return mydata.Rows[0]["Mac"].ToString();
        }
        return null;
    }

    public string  GetCName(string Name)
    {
        string str = "SELECT * FROM SL_User WHERE Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Name ?? string.Empty);
        myAdapter.Fill(mydata);
        conn.Close();
        if (mydata.Rows.Count != 0)
        {
            // This is a direct cast, unlike GetMac, so CName must be a non-null text value for an
            // existing user.
            return (string)mydata.Rows[0]["CName"];
        }
        else
        {
            return null;
        }
    }
    public void UpDateMac(string Name,string Mac)
    {
        string str = "SELECT * FROM SL_User WHERE Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Name ?? string.Empty);
        // The connection stays open after Fill because it was already open, and that same
        // connection then runs the update.
        myAdapter.Fill(mydata);
        // Nothing is written when the uid has no row; this method never creates a user.
        if (mydata.Rows.Count != 0)
        {
            string str1 = "update SL_User set mac=@Mac WHERE Uid=@Uid";
            OleDbCommand myCommand = new OleDbCommand(str1, conn);
            // OLE DB binds these parameters by position rather than by name, so @Mac must be added
            // before @Uid to match their order in the UPDATE text.
            myCommand.Parameters.AddWithValue("@Mac", Mac ?? string.Empty);
            myCommand.Parameters.AddWithValue("@Uid", Name ?? string.Empty);
            myCommand.ExecuteNonQuery();
        }
        conn.Close();
    }

    //返回SL_Data的表格
    public  DataTable Get_sl_Data(DateTime Data,string Uid)
    {
        // The date is placed in the SQL as text in the current culture's short date format and
        // converted by cdate, so that format must be one cdate reads back as the same day.
        string str="SELECT * FROM SL_Data WHERE CheckDate=cdate('"+Data.ToShortDateString()+"')";
        // An empty Uid drops the user filter and returns every user's row for that day. A null Uid
        // still adds the filter and, through the ?? below, matches uid ''.
        if(Uid!=string.Empty)
        {
            str+=" and Uid=@Uid";
        }
       OleDbConnection conn=GetDbConn();
       DataTable mydata=new DataTable();
       OleDbDataAdapter myAdapter=new OleDbDataAdapter(str,conn);
       if (Uid != string.Empty)
       {
           myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Uid ?? string.Empty);
       }
       myAdapter.Fill(mydata);
       conn.Close();
       return mydata;
        
    }

    //根据当前时间写入SL_Data的打卡时间
    public bool Set_sl_Data(string Uid)
    {
        // Each value is today's date plus a time of day, because the TimeSpan text of now and the
        // shift times from Get_WorkTime are parsed back into DateTime; the comparisons below
        // therefore compare only times of day and expect BeginT < EndT < BeginT2 < EndT2.
        DateTime NowTime = DateTime.Parse(DateTime.Now.TimeOfDay.ToString());
        DateTime BTime = DateTime.Parse(Get_WorkTime("日班", "BeginT"));
        DateTime ETime = DateTime.Parse(Get_WorkTime("日班", "EndT"));
        DateTime BTime2 = DateTime.Parse(Get_WorkTime("日班", "BeginT2"));
        DateTime ETime2 = DateTime.Parse(Get_WorkTime("日班", "EndT2"));
        string TimeName ;
        // Example with boundaries 08:00, 12:00, 13:30 and 17:30: at 10:15 with BCheckTime already
        // filled, ECheckTime is written; at 12:40, ECheckTime is written if it is still empty,
        // else BCheckTime2. Before BeginT, BCheckTime is written even if it already holds a value.
        if (NowTime.CompareTo(BTime) < 0)
        {
            TimeName = "BCheckTime";
        }
        else if (NowTime.CompareTo(BTime) > 0 && NowTime.CompareTo(ETime) < 0)
        {
            if (Isnull(DateTime.Now, Uid, "BCheckTime"))
            {
                TimeName = "BCheckTime";
            }
            else
            {
                TimeName = "ECheckTime";
            }
        }
        else if (NowTime.CompareTo(ETime) > 0 && NowTime.CompareTo(BTime2) < 0)
        {
            if (Isnull(DateTime.Now, Uid, "ECheckTime"))
            {
                TimeName = "ECheckTime";
            }
            else
            {
                TimeName = "BCheckTime2";
            }
        }
        else if (NowTime.CompareTo(BTime2) > 0 && NowTime.CompareTo(ETime2) < 0)
        {
            if (Isnull(DateTime.Now, Uid, "BCheckTime2"))
            {
                TimeName = "BCheckTime2";
            }
            else
            {
                TimeName = "ECheckTime2";
            }
        }
        else
        {
            // Reached after EndT2, and also when the time equals any boundary exactly, since every
            // comparison is strict.
            TimeName = "ECheckTime2";
        }
        // Always returns true, and the chosen column is overwritten even if it was already set.
        UpDataTime(DateTime.Now, Uid, TimeName);
        return true;
    }

    //验证是否可以点
    public bool IsOkTime(string Uid, int type)
    {
        // Works like Set_sl_Data(Uid, type): it makes the same slot choice but writes nothing, and
        // it adds a 30-minute early limit on the two start punches. Isnull creates the day's
        // SL_Data row when it is missing, so even this check can insert a row.
        DateTime NowTime = DateTime.Now;
        DateTime TimeNow = DateTime.Parse(NowTime.TimeOfDay.ToString());
        DateTime BTime = DateTime.Parse(Get_WorkTime("日班", "BeginT"));
        DateTime ETime = DateTime.Parse(Get_WorkTime("日班", "EndT"));
        DateTime BTime2 = DateTime.Parse(Get_WorkTime("日班", "BeginT2"));
        DateTime ETime2 = DateTime.Parse(Get_WorkTime("日班", "EndT2"));
        string TimeName;
        //由于两处上班的临界点是ETime和BTime2,可以无论上下班的时候都可以打卡
        if (TimeNow.CompareTo(BTime) < 0)//第1次上班
        {
            if (Isnull(DateTime.Now, Uid, "BCheckTime"))
            {
                TimeName = "BCheckTime";
            }
            else
            {
                return false;
            }
        }
        else if (TimeNow.CompareTo(BTime) > 0 && TimeNow.CompareTo(ETime) < 0)
        {
            // type 0 asks for a start punch and any other value for an end punch. Between EndT and
            // BeginT2 either kind is accepted, mapping to ECheckTime or BCheckTime2.
            if (type == 0)
            {
                if (Isnull(DateTime.Now, Uid, "BCheckTime"))
                {
                    TimeName = "BCheckTime";
                }
                else
                {
                    return false;
                }
            }
            else
            {
                if (Isnull(DateTime.Now, Uid, "ECheckTime"))
                {
                    TimeName = "ECheckTime";
                }
                else
                {
                    return false;
                }
            }
        }
        else if (TimeNow.CompareTo(ETime) > 0 && TimeNow.CompareTo(BTime2) < 0)
        {
            // Here the test is written as type != 0, but the mapping is the same: nonzero gives
            // ECheckTime and zero gives BCheckTime2.
            if (type != 0)
            {
                if (Isnull(DateTime.Now, Uid, "ECheckTime"))
                {
                    TimeName = "ECheckTime";
                }
                else
                {
                    return false;
                }
            }
            else
            {
                if (Isnull(DateTime.Now, Uid, "BCheckTime2"))
                {
                    TimeName = "BCheckTime2";
                }
                else
                {
                    return false;
                }
            }
        }
        else if (TimeNow.CompareTo(BTime2) > 0 && TimeNow.CompareTo(ETime2) < 0)
        {
            if (type == 0)
            {
                if (Isnull(DateTime.Now, Uid, "BCheckTime2"))
                {
                    TimeName = "BCheckTime2";
                }
                else
                {
                    return false;
                }
            }
            else
            {
                if (Isnull(DateTime.Now, Uid, "ECheckTime2"))
                {
                    TimeName = "ECheckTime2";
                }
                else
                {
                    return false;
                }
            }
        }
        else
        {
            // After EndT2, or at an exact boundary, only ECheckTime2 can be chosen, whatever type
            // is.
            if (Isnull(DateTime.Now, Uid, "ECheckTime2"))
            {
                TimeName = "ECheckTime2";
            }
            else
            {
                return false; ;
            }
        }

        if (TimeName == "BCheckTime")//上班卡,距上班时间超过30分钟不允许打卡
        {
            // Start punches open 30 minutes before the start time. With BeginT 08:00, a punch at
            // 07:20 shifts to 07:50 and is refused, while one at 07:35 shifts to 08:05 and is
            // allowed. A BCheckTime chosen after BeginT always shifts past it, so it passes.
            DateTime NowTime1 = TimeNow.AddMinutes(30);
            if (NowTime1.CompareTo(BTime) < 0)
            {
                return false;
            }
        }
        if(TimeName=="BCheckTime2")
        {
            // The same 30-minute window applies to the afternoon start, measured against BeginT2.
            DateTime NowTime2 = TimeNow.AddMinutes(30);
            if (NowTime2.CompareTo(BTime2) < 0)
            {
                return false;
            }
        }
        return true;
    }
    //根据类型写入SL_Data的打卡时间
    public  bool Set_sl_Data(string Uid,int type)
    {
        // Uses the same slot and type rules as IsOkTime, so keep both in step when changing either
        // one. The 30-minute early limit is not checked here. Returns false without writing when
        // the chosen column already has a value.
        DateTime NowTime = DateTime.Parse(DateTime.Now.TimeOfDay.ToString());
        DateTime BTime = DateTime.Parse(Get_WorkTime("日班", "BeginT"));
        DateTime ETime = DateTime.Parse(Get_WorkTime("日班", "EndT"));
        DateTime BTime2 = DateTime.Parse(Get_WorkTime("日班", "BeginT2"));
        DateTime ETime2 = DateTime.Parse(Get_WorkTime("日班", "EndT2"));
        string TimeName;
        //由于两处上班的临界点是ETime和BTime2,可以无论上下班的时候都可以打卡
        if (NowTime.CompareTo(BTime) < 0)//第1次上班
        {
            if (Isnull(DateTime.Now, Uid, "BCheckTime"))
            {
                TimeName = "BCheckTime";
            }
            else
            {
                return false;
            }
        }
        else if (NowTime.CompareTo(BTime) > 0 && NowTime.CompareTo(ETime) < 0)
        {
            if (type == 0)
            {
                if (Isnull(DateTime.Now, Uid, "BCheckTime"))
                {
                    TimeName = "BCheckTime";
                }
                else 
                {
                    return false;
                }
            }
            else
            {
                if (Isnull(DateTime.Now, Uid, "ECheckTime"))
                {
                    TimeName = "ECheckTime";
                }
                else
                {
                    return false;
                }
            }
        }
        else if (NowTime.CompareTo(ETime) > 0 && NowTime.CompareTo(BTime2) < 0)
        {
            if (type != 0)
            {
                if (Isnull(DateTime.Now, Uid, "ECheckTime"))
                {
                    TimeName = "ECheckTime";
                }
                else
                {
                    return false;
                }
            }
            else
            {
                if (Isnull(DateTime.Now, Uid, "BCheckTime2"))
                {
                    TimeName = "BCheckTime2";
                }
                else
                {
                    return false;
                }
            }
        }
        else if (NowTime.CompareTo(BTime2) > 0 && NowTime.CompareTo(ETime2) < 0)
        {
            if (type == 0)
            {
                if (Isnull(DateTime.Now, Uid, "BCheckTime2"))
                {
                    TimeName = "BCheckTime2";
                }
                else
                {
                    return false;
                }
            }
            else
            {
                if (Isnull(DateTime.Now, Uid, "ECheckTime2"))
                {
                    TimeName = "ECheckTime2";
                }
                else
                {
                    return false;
                }
            }
        }
        else
        {
            if (Isnull(DateTime.Now, Uid, "ECheckTime2"))
            {
                TimeName = "ECheckTime2";
            }
            else
            {
                return false; ;
            }
        }
        UpDataTime(DateTime.Now, Uid, TimeName);
        return true;
    }

    //为SL_Data表格修改
    public  bool UpDataTime(DateTime date,string Uid,string TimeName)
    {
        // Bind_Data runs first so the UPDATE has a row to hit; without it, the first punch of a
        // day would change nothing.
        Bind_Data(date, Uid);
        string NowTime = DateTime.Now.ToString();
        // TimeName is spliced into the SQL as a column name, so it must name an existing SL_Data
        // column; the callers pass one of the four check-time columns. The stored value is the
        // full current date and time, converted by cdate.
        string str = "update SL_Data set " + TimeName + "=cdate('" + NowTime + "') WHERE CheckDate=cdate('" + date.ToShortDateString() + "') and Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        OleDbCommand myCommand=new OleDbCommand(str, conn);
        myCommand.Parameters.AddWithValue("@Uid", Uid ?? string.Empty);
        myCommand.ExecuteNonQuery();
        conn.Close();
        return true;
    }

    //检查该字段下的值是否为空
    public bool Isnull(DateTime date, string Uid, string TimeName)
    {
        string str = "SELECT * FROM SL_Data WHERE CheckDate=cdate('" + date.ToShortDateString() + "') and Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Uid ?? string.Empty);
        myAdapter.Fill(mydata);
        conn.Close();
        if (mydata.Rows.Count != 0)
        {
            // DBNull.ToString() is empty, so a NULL column and an empty text both count as not yet
            // punched. TimeName must name a column of SL_Data, or the DataRow indexer throws.
            if (mydata.Rows[0][TimeName].ToString() == string.Empty)
            {
                return true;
            }
            else
            {
                return false;
            }
        }
        else
        {
            // A missing row is created on the spot and treated as having every column empty.
            Bind_Data(date, Uid);
            return true;
        }
    }

    //获得考勤时间
    public string Get_WorkTime(string WorkTimeName,string TimeName)
    {
        string str = "SELECT * FROM SL_WorkTime WHERE WorkTimeName=@WorkTimeName";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@WorkTimeName", WorkTimeName ?? string.Empty);
        myAdapter.Fill(mydata);
        conn.Close();
        if (mydata.Rows.Count != 0)
        {
            // Returns the column's time of day as TimeSpan text and drops its date part; for
            // example, a stored 08:00 gives 08:00:00. The cast needs a non-null Date/Time value.
            return  ((DateTime)mydata.Rows[0][TimeName]).TimeOfDay.ToString();
        }
        // Returns null when no shift with that name exists.
        return null;
    }



    //绑定_data
    public  void Bind_Data(DateTime Date,string Uid)
    {
        string str = "SELECT * FROM SL_Data WHERE CheckDate=cdate('" + Date.ToShortDateString() + "') and Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Uid ?? string.Empty);
        myAdapter.Fill(mydata);
        // Inserts the day's row only when none exists for this user, so repeated calls add no
        // duplicate row.
        if (mydata.Rows.Count == 0)
        {
            // CheckDate and weekDy come from the current clock, not from the Date argument. weekDy
            // gets the English DayOfWeek name, such as Monday.
            string str1 =
            "insert into SL_Data (CheckDate,Uid,weekDy) values (cdate('" + DateTime.Now.Date.ToString() + "'),@Uid,@WekDY)";
            OleDbCommand myInserCommand = new OleDbCommand(str1, conn);

            // Parameters are bound by position, @Uid then @WekDY, matching the VALUES list.
            myInserCommand.Parameters.Add(new OleDbParameter("@Uid", OleDbType.Char, 255));
            myInserCommand.Parameters["@Uid"].Value = Uid;
            myInserCommand.Parameters.Add(new OleDbParameter("@WekDY", OleDbType.Char, 255));
            myInserCommand.Parameters["@WekDY"].Value = DateTime.Now.DayOfWeek.ToString();
            myInserCommand.ExecuteNonQuery();
        }
        conn.Close();
    }

    //加入USER
    public  bool Bind_User(string Name, string CName, string Address, string PassWord)
    {
        // Adds a user only when the uid is new. It returns true after the insert, or false when
        // the uid already exists, leaving that row untouched. Address is stored in the Did column
        // and PassWord in sPwd as given.
        string str = "SELECT * FROM SL_User WHERE Uid=@Uid";
        OleDbConnection conn = GetDbConn();
        DataTable mydata = new DataTable();
        OleDbDataAdapter myAdapter = new OleDbDataAdapter(str, conn);
        myAdapter.SelectCommand.Parameters.AddWithValue("@Uid", Name ?? string.Empty);
        myAdapter.Fill(mydata);
        if (mydata.Rows.Count == 0)
        {
            string str1 =
                "insert into SL_User (Uid,CName,Did,sPwd) values (@Uid,@CName,@Did,@sPwd)";
            OleDbCommand myInserCommand = new OleDbCommand(str1, conn);
       
            myInserCommand.Parameters.Add(new OleDbParameter("@Uid", OleDbType.Char, 255));
            myInserCommand.Parameters["@Uid"].Value = Name;
            myInserCommand.Parameters.Add(new OleDbParameter("@CName", OleDbType.Char, 255));
            myInserCommand.Parameters["@CName"].Value = CName;
            myInserCommand.Parameters.Add(new OleDbParameter("@Did", OleDbType.Char, 255));
            myInserCommand.Parameters["@Did"].Value = Address;
            myInserCommand.Parameters.Add(new OleDbParameter("@sPwd", OleDbType.Char, 255));
            myInserCommand.Parameters["@sPwd"].Value = PassWord;
            myInserCommand.ExecuteNonQuery();
            conn.Close();
            return true;
        }
        else
            conn.Close();
        return false;
    }

    /// <summary>
    /// Looks through the root's children named appSettings, in any letter case, and takes the value
    /// attribute of the first child whose key attribute matches sKey ignoring case.
    /// </summary>
    private string ReadXMLConfig(string sKey)
    {
        string PhysicalApplicationPath = HttpContext.Current.Request.PhysicalApplicationPath;
        string file = "CheckCard\\WebDb.config";
        string sValue = "";
        // A missing file simply yields an empty string.
        if (System.IO.File.Exists(System.IO.Path.Combine(PhysicalApplicationPath, file)) == true)
        {
            XmlDocument xmldoc = new XmlDocument();
            // A null XmlResolver keeps Load from fetching external DTDs or entities.
            xmldoc.XmlResolver = null;
            // Any exception is swallowed, and whatever was found so far is returned. Examples
            // include a comment node hitting the XmlElement cast in a foreach, or an entry with no
            // key attribute.
            try
            {
                xmldoc.Load(System.IO.Path.Combine(PhysicalApplicationPath, file));
                XmlNodeList xnlRoot = xmldoc.DocumentElement.ChildNodes;
                foreach (XmlElement xm in xnlRoot)
                {
                    if (xm.Name.ToLower() == "appsettings")
                    {
                        XmlNodeList xnlSettings = xm.ChildNodes;
                        if (xnlSettings.Count > 0)
                        {
                            foreach (XmlElement xmSetting in xnlSettings)
                            {
                                if (xmSetting.Attributes["key"].InnerXml.ToLower() == sKey.ToLower())
                                {
                                    sValue = xmSetting.Attributes["value"].Value;
                                    // break leaves only the inner loop, so a later appSettings
                                    // element holding the same key would overwrite the value.
                                    break;
                                }
                            }
                        }
                    }
                }

            }
            catch
            {
            }
        }
        return sValue;

    }
}
