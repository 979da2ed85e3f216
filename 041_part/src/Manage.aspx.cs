/*
 * Builds a frameset management page and exposes Ajax-callable login and logout handlers. On first
 * load it reads a set of system parameters. When MisAllCtrl is off, it replaces the main frame
 * control with a new frame whose src is picked from the first enabled feature flag. Login_In and
 * Login_Out hand the work to LoginInfo and then stamp a random value into session. The gLPETotal
 * wrappers check those session keys, so the automatic login or logout runs at most once per
 * session and only while gLPETotal is off.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Ajax;
using GARRAVEX.System;
using GARRAVEX.Catalog;
using System.Data.SqlClient;
using System.Collections.Generic;

public partial class MisFrame_Manage : System.Web.UI.Page
{
    public string topage;
    protected void Page_Load(object sender, EventArgs e)
    {
        // Requests with no operation user id are transferred to the error page with code 10.
        if (ClsPub.OperationUid == 0)
        {
            Server.Transfer("err.aspx?err=10");
        }
        // Registers this page type so script can call its AjaxMethod members; this runs on
        // postbacks too.
        Ajax.Utility.RegisterTypeForAjax(typeof(MisFrame_Manage));
        if (!this.Page.IsPostBack)
        {
            GetQuatatix_Sys Quatatix = new GetQuatatix_Sys();
            // Each flag goes through CBool, so stored values such as "1", "on", "0", "off", "" or
            // "true" are all accepted.
            bool MisAllCtrl = CBool(Quatatix.GetSysPara("MisAllCtrl"));
            bool MisInfoBox = CBool(Quatatix.GetSysPara("MisInfoBox"));
            bool MisMailBox = CBool(Quatatix.GetSysPara("MisMailBox"));
            bool MisForum = CBool(Quatatix.GetSysPara("MisForum"));
            bool MisCheckWork = CBool(Quatatix.GetSysPara("MisCheckWork"));
            bool MisCommune = CBool(Quatatix.GetSysPara("MisCommune"));
            bool MisClientManage = CBool(Quatatix.GetSysPara("MisClientManage"));
            bool LPETotal = CBool(Quatatix.GetSysPara("gLPETotal"));
            // With MisAllCtrl false, the declared main control is removed from parent and replaced
            // by a generated frame with id "right"; with it true the markup frames are left
            // unchanged.
            if (!MisAllCtrl)
            {
                parent.Controls.Remove(main);
                HtmlGenericControl RightFrame = new HtmlGenericControl("Frame");
                RightFrame.ID = "right";
                RightFrame.Attributes.Add("marginWidth", "0");
                RightFrame.Attributes.Add("marginHeight", "0");
                RightFrame.Attributes.Add("frameBorder", "no");
                RightFrame.Attributes.Add("scrolling", "no");
                string strURL_Right = "";
                // The branches are tried in order, so only the first enabled flag sets the src; if
                // none is enabled the frame is still added, but without a src.
                if (MisInfoBox)//以主页方式打开信息通
                {
                    GARRAVEX.Catalog.CatalogBase cb1 = new GARRAVEX.Catalog.CatalogBase();
                    DataTable dt1 = cb1.GetOrgTree();
                    DataRow[] dr1 = null;
                    long sId = 0;
                    // Default target, kept when the org tree has no matching row or the user
                    // version matches neither value below.
                    strURL_Right = "misDataBase.aspx?sv=" + ClsPub.curSV + "&db=" + ClsPub.curDB + "&dbdesc=" + ClsPub.curDB;
                    if (dt1 != null && dt1.Rows.Count > 0)
                    {
                        // Looks for the tree node with GDBH 'mireMexUser' owned by the current
                        // user; only the first match's ID is passed on as CID.
                        dr1 = dt1.Select("GDBH='mireMexUser' and Owner=" + ClsPub.curUID);
                        if (dr1.Length > 0)
                        {
                            sId = System.Convert.ToInt64(dr1[0]["ID"]);
                            if (ClsPub.sUserVer.ToUpper() == "NETWEB")
                            {
                                strURL_Right = "personal_In.aspx?SV=" + ClsPub.curSV + "&DB=" + ClsPub.curDB + "&CID=" + sId;
                            }
                            else if (ClsPub.sUserVer.ToUpper() == "MYINFOBOX")
                            {
                                strURL_Right = "personal_Out.aspx?SV=" + ClsPub.curSV + "&DB=" + ClsPub.curDB + "&CID=" + sId;
                            }
                        }
                    }
                    RightFrame.Attributes.Add("src", strURL_Right);
                }
                else if (MisMailBox)//以主页方式打开邮箱
                {
                    strURL_Right = "../ProcessMail/MailBox.aspx?SV=" + ClsPub.curSV + "&DB=" + ClsPub.curDB + "&CkId=1";
                    RightFrame.Attributes.Add("src", strURL_Right);
                }
                else if (MisForum)//以主页方式打开内部交流
                {
                    strURL_Right = "../Forum/Forum_Main.aspx?SV=" + ClsPub.curSV + "&DB=" + ClsPub.curDB;
                    RightFrame.Attributes.Add("src", strURL_Right);
                }
                else if (MisCheckWork)//以主页方式打开签到
                {
                    strURL_Right = "../QKSystem/CheckinMain.aspx?XUID=" + ClsPub.curUID;
                    RightFrame.Attributes.Add("src", strURL_Right);
                }
                else if (MisCommune)
                {
                    strURL_Right = "../Chat/Default.aspx?SV=" + ClsPub.curSV + "&DB=" + ClsPub.curDB + "&CID=0";
                    RightFrame.Attributes.Add("src", strURL_Right);
                }
                else if (MisClientManage)
                {
                    strURL_Right = "../Client_Management/CMSearch.aspx";
                    RightFrame.Attributes.Add("src", strURL_Right);
                }
                parent.Controls.Add(RightFrame);
            }
        }
        #region 桌面工具平台进入
        //桌面工具平台进入
        if (Request.QueryString["LoginType"] == "DesktopTool")
        {
            // Applied on every request, postbacks included, so the top frame keeps the DesktopTool
            // login type.
            htop.Attributes.Add("src", "Top.aspx?LoginType=DesktopTool");
        }
        #endregion
    }
    #region Web 窗体设计器生成的代码
    /// <summary>
    /// InitializeComponent hooks Page_Load onto Load before base.OnInit raises Init.
    /// </summary>
    override protected void OnInit(EventArgs e)
    {
        //
        // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        //
        InitializeComponent();
        base.OnInit(e);
    }
    
    /// <summary>
    /// 设计器支持所需的方法 - 不要使用代码编辑器修改
    /// 此方法的内容。
    /// </summary>
    private void InitializeComponent()
    {    
        this.Load += new System.EventHandler(this.Page_Load);
    }
    #endregion

    #region 登录方式处理

    #region 将页面改造为同步的
    /// <summary>
    /// 登录处理
    /// </summary>
    /// <param name="LPurpose">登录方式</param>
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void Login_In(short LPurpose)
    {
        // The purpose code is copied onto a LoginUser and LoginOperate carries out the login.
        LoginUser LU = new LoginUser();
        LU.LPurpose = LPurpose;
        LoginInfo LI = new LoginInfo();
        //调用选择方式 共同体或者办公自动化
        LI.LoginOperate(LU);
        Random rd = new Random();
        // Any non-null value marks login as done for this session; LoginIn_gLPETotal only checks
        // that the key exists, not what it holds.
        HttpContext.Current.Session["LoginCheckIn"] = rd.Next().ToString();
    }
    /// <summary>
    /// 登录操作中可修改处理，更新处理结果
    /// </summary>
    /// <param name="lpother">需要更新的内容SQL语句部分或全部</param>
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void PurposeOther(string lpother)
    {
        LoginInfo LI = new LoginInfo();
        // The caller's text goes through unchanged as the first argument, with an empty string as
        // the second.
        LI.LPEOther(lpother, "");
    }
    /// <summary>
    /// 退出处理
    /// </summary>
    /// <param name="LPurpose">退出方式</param>
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void Login_Out(short LPurpose)
    {
        LoginUser LU = new LoginUser();
        LU.LEffect = LPurpose;
        LoginInfo LI = new LoginInfo();
        LI.LogoutOperate(LU);
        Random rd = new Random();
        // Works like LoginCheckIn: it marks logout as done, so LoginOut_gLPETotal will not repeat
        // it.
        HttpContext.Current.Session["LoginCheckOut"] = rd.Next().ToString();
    }
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public bool LoginIn_gLPETotal()
    {
        GetQuatatix_Sys Quatatix_obj = new GetQuatatix_Sys();
        bool LPETotal = CBool(Quatatix_obj.GetSysPara("gLPETotal"));
        // Example with gLPETotal off: the first call finds no key, runs Login_In(9), which sets
        // the key, and returns false; later calls return false without logging in. With gLPETotal
        // on and no key, it returns true and no login is made.
        if (HttpContext.Current.Session["LoginCheckIn"] == null)
        {
            if (!LPETotal)
            {
                Login_In(9);
                return false;
            }
            else
            {
                return true;
            }
        }
        return false;
    }
    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public bool LoginOut_gLPETotal()
    {
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        // Before the parameter is read, the user connection is reset to its current server and
        // database whenever either differs from the server-side names.
        if (uc.curSV != uc.SerSVName || uc.curDB != uc.SerDBName)
        {
            uc.ReSet(uc.curSV, uc.curDB);
        }

        GetQuatatix_Sys Quatatix_obj = new GetQuatatix_Sys();
        bool LPETotal = CBool(Quatatix_obj.GetSysPara("gLPETotal"));
        if (HttpContext.Current.Session["LoginCheckOut"] == null)
        {
            if (!LPETotal)
            {
                // Same pattern as the login wrapper, using logout code 4 and the LoginCheckOut
                // key.
                Login_Out(4);
                return false;
            }
            else
            {
                return true;
            }
        }
        return false;
    }
    /// <summary>
    /// 判定返回值bool类型
    /// </summary>
    /// <param name="obj"></param>
    /// <returns></returns>
    public bool CBool(object obj)
    {
        // Matching ignores case: "On" becomes "on", and its upper-case form equals "ON", so the
        // result is true.
        string re = obj.ToString().ToLower();
        if (re == "0")
        {
            return false;
        }
        else if (re.ToUpper() == "ON")
        {
            return true;
        }
        else if (re.ToUpper() == "OFF")
        {
            return false;
        }
        else if (re == "1")
        {
            return true;
        }
        else if (re == "")
        {
            return false;
        }
        // Any other value goes to Convert.ToBoolean, which accepts "true" or "false" in any case
        // and throws FormatException for other strings.
        return System.Convert.ToBoolean(obj);
    }
    #endregion
    #endregion
}
