/*
 * Records login sessions for the current user through Cls_LoginInfo. Each public log method maps a
 * LoginUser onto the shared clogin object in LogAction and runs it on the SQL connection taken
 * once in the constructor. LoginOperate writes a new login row and keeps the returned lid. It then
 * calls SetErrorout, which closes rows whose start date is not today and all but the last of the
 * user's listed rows. LogoutOperate closes the row named by the caller's Lid.
 */
using System;
using System.Web;
using System.Data;
using GARRAVEX.UserConn;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_L;

public class LoginInfo
{
    /// <summary>
    /// One connection and one Cls_LoginInfo serve every call on this instance. Each LogAction case
    /// sets only some clogin properties, so values from earlier calls stay in place.
    /// </summary>
    private UserConn dbuc;
    private SqlConnection dbcon;
    private Cls_LoginInfo clogin;
    public LoginInfo()
    {
        dbuc = new UserConn();
        dbcon = dbuc.GetSqlDBconn();
        clogin = new Cls_LoginInfo();
    }

    /// <summary>
    /// Login 登入LOG
    /// </summary>
    /// <param name="aLoginUser"></param>
    /// <returns></returns>
    public DataTable LogIn(LoginUser aLoginUser)
    {
        return LogAction("Login", aLoginUser);
    }

    /// <summary>
    /// LogOut 登出Log
    /// </summary>
    /// <param name="aLoginUser"></param>
    /// <returns></returns>
    public DataTable LogOut(LoginUser aLoginUser)
    {
        return LogAction("Exit", aLoginUser);
    }

    /// <summary>
    /// LogOut_o 登出_o Log
    /// </summary>
    /// <param name="aLoginUser"></param>
    /// <returns></returns>
    public DataTable LogOut_o(LoginUser aLoginUser)
    {
        return LogAction("Exit_o", aLoginUser);
    }
    /// <summary>
    /// GetLog 取得該USER的Log
    /// </summary>
    /// <param name="aLoginUser"></param>
    /// <returns></returns>
    public DataTable GetLog(LoginUser aLoginUser)
    {
        return LogAction("Get", aLoginUser);
    }

    /// <summary>
    /// LogAct 寫入用戶的活動時間
    /// </summary>
    /// <param name="aLoginUser">LoginUser物件</param>
    /// <returns></returns>
    public DataTable LogAct(LoginUser aLoginUser)
    {
        return LogAction("ActiveTime", aLoginUser);
    }

    /// <summary>
    /// LPEOther 紀錄CRT分數
    /// </summary>
    /// <param name="lpother"></param>
    /// <param name="leother"></param>
    /// <returns></returns>
    public DataTable LPEOther(string lpother, string leother)
    {
        return LPEOtherInfo(lpother, leother);
    }

    /// <summary>
    /// LogAction 對Log動作
    /// </summary>
    /// <param name="ActionName">Login, Exit, Exit_o, Get</param>
    /// <param name="aLogUser"></param>
    /// <returns></returns>
    private DataTable LogAction(string ActionName, LoginUser aLogUser)
    {
        DataTable dt;
        switch (ActionName)
        {
            case "Login":
                clogin.UID = aLogUser.Uid;
                clogin.StartTime = aLogUser.StartTime;
                clogin.LoginIP = aLogUser.LoginIP;
                clogin.Lsession = aLogUser.LSession;
                clogin.CBrowser = aLogUser.CBrowser;
                clogin.LPurpose = aLogUser.LPurpose;
                clogin.Action = ActionName;
                break;
            case "Exit":
                clogin.LID = aLogUser.Lid;
                clogin.EndTime = aLogUser.EndTime;
                clogin.LEffect = aLogUser.LEffect;
                clogin.Action = ActionName;
                break;
            // Exit_o closes the row chosen by Lid_o instead of Lid, but it is sent with the
            // ordinary Exit action.
            case "Exit_o":
                clogin.LID = aLogUser.Lid_o;
                clogin.EndTime = aLogUser.EndTime;
                clogin.Action = "Exit";
                break;
            case "Get":
                clogin.UID = aLogUser.Uid;
                clogin.Action = ActionName;
                break;
            // GETTJ sends only the Description text as its criterion; SetErrorout uses it.
            case "GETTJ":
                clogin.Description = aLogUser.Description;
                clogin.Action = ActionName;
                break;
            case "ActiveTime":
                clogin.LID = aLogUser.Lid;
                clogin.ActiveTime = aLogUser.ActiveTime;
                clogin.Action = ActionName;
                break;
        }
        // The connection is closed after each call, and the same object is passed again by ref on
        // the next one.
        dt = clogin.LoginInfo(ref dbcon);
        dbcon.Close();
        return dt;
    }

    /// <summary>
    /// LPEOtherInfo
    /// </summary>
    /// <param name="lpother"></param>
    /// <param name="leother"></param>
    /// <returns></returns>
    private DataTable LPEOtherInfo(string lpother, string leother)
    {
        Cls_LPEOtherInfo cLPEO = new Cls_LPEOtherInfo();
        LoginUser lu = new LoginUser();
        // LID comes from a newly constructed LoginUser, not from a caller's object.
        cLPEO.LID = lu.Lid;
        cLPEO.LPOther = lpother;
        cLPEO.LEOther = leother;
        cLPEO.Action = "ADD";
        DataTable dt = cLPEO.LPEOtherInfo(ref dbcon);
        dbcon.Close();
        return dt;
    }
    /// <summary>
    /// OnlineStatus 取得使用者是否在線上的消息，GetLog 不為0 便是在線上
    /// </summary>
    /// <param name="aLogUser"></param>
    /// <returns></returns>
    public bool OnlineStatus(LoginUser aLogUser)
    {
        bool isOnline = false;
        DataTable dt = LogAction("Get",aLogUser);
        // Any row returned by the Get action counts as online.
        if (dt.Rows.Count>0)
        {
            isOnline = true;
        }
        return isOnline;
    }

    /// <summary>
    /// SetErrorout  如果已經連續登出兩次即把之前登入的Log設為登出
    /// </summary>
    /// <param name="aLogUser"></param>
    public void SetErrorout(LoginUser aLogUser)
    {

        // aLogUser is modified here: Description, Lid_o and EndTime are overwritten.
        aLogUser.Description = "OnlineStatus = 1";
        DataTable dt = LogAction("GETTJ", aLogUser);
        if (dt.Rows.Count != 0)
        {
            foreach (DataRow r in dt.Rows)
            {

                DateTime t = Convert.ToDateTime(r["StartTime"]);
                // Only the date part is compared. A row started yesterday at 23:50 differs from
                // today's date and is closed; one started today at 00:10 is kept.
                string time = t.ToString("yyyy-MM-dd HH:mm:ss");
                string[] stime = time.Split(' ');
                string LTime = stime[0];
                DateTime e = DateTime.Now;
                string NowTime = e.ToString("yyyy-MM-dd");
                if (LTime != NowTime)
                {
                    aLogUser.Lid_o = Convert.ToInt32(r["LID"]);
                    aLogUser.EndTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                    LogOut_o(aLogUser);
                }
            }
        }
        DataTable dtGet = GetLog(aLogUser);
        int i = dtGet.Rows.Count;
        // With several rows, all but the last in returned order are closed; for 3 rows, rows 0 and
        // 1 get Exit_o and row 2 stays open.
        if (i>1) {
          int j = 0;
            foreach (DataRow r in dtGet.Rows)
            {
                if (j != i - 1)
                {
                    aLogUser.Lid_o = Convert.ToInt32(r["LID"]);
                    aLogUser.EndTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
                    LogOut_o(aLogUser);
                }
                j += 1;
            }
        }
    }


    /// <summary>
    /// LoginOperate 登入Login表記錄
    /// </summary>
    /// <param name="aLogUser"></param>
    public void LoginOperate(LoginUser aLogUser)
    {
        UserConn uc = new UserConn();
        aLogUser.Uid = uc.UserUID;
        aLogUser.StartTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
        DataTable dt = LogIn(aLogUser);
        // Lid is kept only when LogIn returns a row, and it is the value LogOut later closes.
        if (dt != null && dt.Rows.Count > 0)
        {
            aLogUser.Lid = Convert.ToInt32(dt.Rows[0]["lid"]);
        }
        // Cleanup works on a fresh LoginUser holding only Uid, so aLogUser keeps its Lid and
        // times. It runs after LogIn, so the new row already exists when the user's rows are
        // counted.
        LoginUser lu=new LoginUser();
        lu.Uid = uc.UserUID;
        SetErrorout(lu);//假如今日已有登入未登出的紀錄，即把昨日以前登入的資料都設為異常登出.
    }

    /// <summary>
    /// LogoutOperate 通知登出LoginLog表
    /// </summary>
    /// <param name="aLogUser"></param>
    public void LogoutOperate(LoginUser aLogUser)
    {
        UserConn uc = new UserConn();
        aLogUser.Uid = uc.UserUID;
        aLogUser.EndTime = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
        // The Exit action sends Lid, EndTime and LEffect, so aLogUser.Lid must already name the
        // open login row.
        LogOut(aLogUser);
    }
}
