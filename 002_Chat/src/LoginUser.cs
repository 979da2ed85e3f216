/*
 * Holds login details for one web user. Lid lives in the ASP.NET session so it lasts across
 * requests, while LSession, LoginIP and CBrowser are read live from HttpContext.Current on every
 * access. The other properties are plain per-instance fields that a caller has to fill. Any member
 * that touches HttpContext needs a current request, and Lid and LSession also need a session.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI;

/// <summary>
/// LoginUser 用户登陆信息
/// </summary>
public class LoginUser
{
    public LoginUser()
    {
    }

    /// <summary>
    /// A missing session key reads as 0. Any stored value goes through Convert.ToInt32, so the
    /// setter and getter round-trip an int.
    /// </summary>
    public int Lid
    {
        get
        {
            if (System.Web.HttpContext.Current.Session["Lid"] == null)
                return 0;
            else
                return Convert.ToInt32(System.Web.HttpContext.Current.Session["Lid"]);
        }
        set
        { 
            System.Web.HttpContext.Current.Session["Lid"] = value;
        }
    }

    /// <summary>
    /// Public backing field for Lid_o, so writes to it directly and through the property are the
    /// same.
    /// </summary>
    public int _lid_o;
    public int Lid_o
    {
        get
        {
            return _lid_o; ;
        }
        set
        {
             _lid_o=value;
        }
    }

    private int _uid;
    public int Uid
    {
        get
        {
            return _uid;
        }
        set
        {

            _uid = value;
        }
    }

    /// <summary>
    /// Returns the ASP.NET session identifier, which is tied to the session and not to this object.
    /// </summary>
    public string LSession
    {
        get
        {
            return System.Web.HttpContext.Current.Session.SessionID;
        }
    }

    private string _starttime;

    public string StartTime
    {
        get
        {
            return _starttime;
        }
        set
        {
          _starttime= value;
        }
    }

    private string _endtime;

    public string EndTime
    {
        get
        {
            return _endtime;
        }
        set
        {
           _endtime =value;
        }
    }

    private string _activetime;
    public string ActiveTime
    {
        get
        {
            return _activetime;
        }
        set
        {
            _activetime = value;
        }
    }

    /// <summary>
    /// Reports the address the server sees for the current request. It is computed on each read and
    /// never stored.
    /// </summary>
    public string LoginIP
    {
        get
        {
            return System.Web.HttpContext.Current.Request.UserHostAddress;
        }
    }

    /// <summary>
    /// Returns Request.Browser.Type for the current request, as detected by ASP.NET's browser
    /// capabilities.
    /// </summary>
    public string CBrowser
    {
        get
        {
            HttpBrowserCapabilities TheBrowser = System.Web.HttpContext.Current.Request.Browser;
            return TheBrowser.Type;
        }
    }

    private short _onlinestatus;
    public short OnlineStatus
    {
        get
        {
            return _onlinestatus;
        }
        set
        {
            _onlinestatus = value;
        }
    }

    private string _description;

    public string Description
    {
        get
        {
            return _description;
        }
        set
        {
            _description = value;
        }
    }

    private short _lpurpose;
    public short LPurpose
    {
        get
        {
            return _lpurpose;
        }
        set
        {
            _lpurpose = value;
        }
    }

    private short _leffect;
    public short LEffect
    {
        get
        {
            return _leffect;
        }
        set
        {
            _leffect = value;
        }
    }
}
