/*
 * Displays, creates, updates and deletes one catalog record and its named "other field" values,
 * keyed by the CID query-string value. On a first request with action=show, Page_Load fills the
 * form through show() and hides buttons the user has no right to use. Add, Upd and Del run on
 * postback: they read posted values, write them through the catalog classes, and register a client
 * callback (addFinish, updFinish or delFinish). The cnn field is not held open between steps: each
 * helper gets a fresh connection into it and closes it after its one call.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.Net.Sockets;
using System.Web.SessionState;
using System.Data.OleDb;

//功能描述：侨众个人史料 创建，修改，删除

public partial class TWInfoManagement_CompatriotInfo : System.Web.UI.Page, IRequiresSessionState
{
    /// <summary>
    /// Supplies the connection and the UserUID/UserPsw pair that every catalog and field call below
    /// sends; show() declares a local with the same name, which hides this field inside that
    /// method.
    /// </summary>
    GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();   //用户资料
    /// <summary>
    /// Overwritten by each method before use and closed after its single call, so no method depends
    /// on a connection left open by another.
    /// </summary>
    private SqlConnection cnn;
    /// <summary>
    /// emergency, area, vocation and lastCR are filled by show() but no server control is bound to
    /// them here; being public, the page markup can read them to preselect the radio and select
    /// inputs.
    /// </summary>
    public string emergency;
    public string area;
    public string vocation;
    public string lastCR;
    public string comeFSDate;

    protected void Page_Load(object sender, EventArgs e)
    {
        //获取当前信息影印件ID
        string action = Request.QueryString["action"];

        // The postback check matters: on postback the posted input values are already loaded
        // before Page_Load, so calling show() again would replace the user's edits with stored
        // values.
        if (action == "show" && !Page.IsPostBack)
        {
            show();

            //如果没有删除权利，则隐藏删除按钮
            if (!DelRight())
            {
                // Hiding only sets CSS display:none, so the button is still rendered; Del repeats
                // the DelRight check before deleting.
                Button3.Style.Add("display", "none");
            }

            //如果没有修改权利，则隐藏'档案登记页'的‘修改’按钮
            if (!UpdRight())
            {
                but_updEntrance.Style.Add("display", "none");
            }
        }
    }

    /// <summary>
    /// 绑定页面数据 
    /// </summary>
    protected void show()
    {
        //获取当前文件ID
        Int64 CID = Convert.ToInt64(Request.QueryString["CID"]);

        //实例化对象
        GARRAVEX.Catalog.CatalogBase cat_dr = new GARRAVEX.Catalog.CatalogBase();
        // A missing CID converts to 0. Rows[0] is read without a count check, so a CID with no
        // catalog row throws IndexOutOfRangeException.
        DataTable dt_ct = cat_dr.GetCatalog(CID);


        txt_subject.Value = Convert.ToString(dt_ct.Rows[0]["Subject"]);
        emergency = Convert.ToString(dt_ct.Rows[0]["Emergency"]);
        // Convert.ToDateTime throws InvalidCastException if FileDate is DBNull; otherwise the date
        // is shown as year-month-day with zero-padded month and day.
        txt_fileDate.Value = Convert.ToDateTime(dt_ct.Rows[0]["FileDate"]).ToString("yyyy-MM-dd");
        txt_tag.Value = Convert.ToString(dt_ct.Rows[0]["Tag"]);
        txt_author.Value = Convert.ToString(dt_ct.Rows[0]["Author"]);
        txt_geogID.Value = Convert.ToString(dt_ct.Rows[0]["GeogID"]);
        txt_ZTC.Value = Convert.ToString(dt_ct.Rows[0]["ZTC"]);
        txt_FLH.Value = Convert.ToString(dt_ct.Rows[0]["FLH"]);

        //实例化连接对表
        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection cnn = new SqlConnection();
        cnn = uc.GetSqlDBconn();

        //获取其他字段内容
        ZaltaTro.ClTo_G.Cls_GetOtherField OF = new ZaltaTro.ClTo_G.Cls_GetOtherField();
        OF.CID = CID;
        OF.OperationUid = uc.UserUID;
        OF.Password = uc.UserPsw;
        // cnn is passed by ref, so the callee may swap it; Close acts on whatever connection cnn
        // holds after the call.
        DataTable dt_other = OF.GetOtherField(ref cnn);
        cnn.Close();


        // Each row is matched on its Name; names not listed are ignored, and if a name occurs
        // twice the later row's value wins.
        foreach (DataRow dr in dt_other.Rows)
        {
            string c = Convert.ToString(dr["Name"]);
            switch (c)
            {
                // Region, occupation and former household registration go to the public fields for
                // the markup; the remaining names are written straight into their input controls.
                case "所属地区":
                    area = Convert.ToString(dr["Value"]);
                    break;
                case "移动电话":
                    txt_MPNum.Value = Convert.ToString(dr["Value"]);
                    break;
                case "电子邮箱":
                    txt_email.Value = Convert.ToString(dr["Value"]);
                    break;
                case "职业":
                    vocation = Convert.ToString(dr["Value"]);
                    break;
                case "原户籍":
                    lastCR = Convert.ToString(dr["Value"]);
                    break;
                case "原住址":
                    txt_lastAddress.Value = Convert.ToString(dr["Value"]);
                    break;
                case "现住址":
                    txt_nowAddress.Value = Convert.ToString(dr["Value"]);
                    break;
                case "来佛年度":
                    txt_comeFSDate.Value = Convert.ToString(dr["Value"]);
                    break;

            }

        }
    }

    /// <summary>
    /// 创建侨众个人史料
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Add(object sender, EventArgs e)
    {
        //获取父ID
        Int64 pCid = Convert.ToInt64(Request.QueryString["CID"]);

        //如果目标文件夹为0即为虚拟根,则自动获取3H TW
        if (pCid == 0)
        {
            // A CID that is absent or "0" both give pCid 0, and then the parent folder id comes
            // from the system parameter "mireMexTWInfoCid".
            GARRAVEX.System.GetQuatatix_Sys sys = new GARRAVEX.System.GetQuatatix_Sys();
            pCid = Convert.ToInt64(sys.GetSysPara(uc.SerSVName, uc.SerDBName, "mireMexTWInfoCid"));
        }

        //创建档案目录
        //实例化对象
        GARRAVEX.Catalog.AddFile fileInfo = new GARRAVEX.Catalog.AddFile();
        //获取值
        fileInfo.Catalog.Subject = Request["txt_subject"];
        // The radio and select values are read from the posted form only, while the text inputs
        // use Request[key], which also searches the query string, cookies and server variables,
        // query string first, so a query-string key with the same name would win.
        fileInfo.Catalog.Emergency = Request.Form["radio_emergency"];
        fileInfo.Catalog.FileDate = Request["txt_fileDate"];
        fileInfo.Catalog.Tag = Request["txt_tag"];
        fileInfo.Catalog.Author = Request["txt_author"];
        fileInfo.Catalog.GeogID = Request["txt_geogID"];
        fileInfo.Catalog.ZTC = Request["txt_ZTC"];
        fileInfo.Catalog.FLH = Request["txt_FLH"];
        fileInfo.Catalog.Kind = 1;
        fileInfo.Catalog.ToFolderID = pCid;
        fileInfo.Catalog.Suffix = ".HTM";
        fileInfo.Catalog.Operation = "新建";
        fileInfo.Catalog.OperationUid = uc.UserUID;
        fileInfo.Catalog.Password = uc.UserPsw;

        // The returned id of the new record is what the other fields are attached to and what
        // addFinish receives.
        Int64 cid = fileInfo.Add_Catalog();


        //添加 或 修改 其他字段
        Otherfield(cid, "所属地区", "1", Request.Form["sel_area"]);
        // Each Otherfield call opens and closes its own connection, so these eight writes use
        // eight connections; a failure partway leaves the earlier writes in place.
        Otherfield(cid, "移动电话", "1", Request["txt_MPNum"]);
        Otherfield(cid, "电子邮箱", "1", Request["txt_email"]);
        Otherfield(cid, "职业", "1", Request.Form["sel_vocation"]);
        Otherfield(cid, "原户籍", "1", Request.Form["sel_lastCR"]);
        Otherfield(cid, "原住址", "1", Request["txt_lastAddress"]);
        Otherfield(cid, "现住址", "1", Request["txt_nowAddress"]);
        Otherfield(cid, "来佛年度", "1", Request["txt_comeFSDate"]);




        //完成之后输出addFinish
        this.Page.ClientScript.RegisterStartupScript(GetType(), "AddRY", "<script>addFinish(" + cid + ");</script>");
    }

    /// <summary>
    /// 修改侨众个人史料
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Upd(object sender, EventArgs e)
    {
        //获取当前ID
        Int64 cid = Convert.ToInt64(Request.QueryString["CID"]);
        // The connection is taken before the catalog read, but GetCatalog does not use it; it is
        // used only by UpdateCatalog.
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_U.Cls_UpdateCatalog uFile = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        GARRAVEX.Catalog.CatalogBase cat_dr = new GARRAVEX.Catalog.CatalogBase();
        // The record is read here only for MjID, which the form does not post, so the update sends
        // the stored value back unchanged.
        DataTable dt_ct = cat_dr.GetCatalog(cid);

        //获取值 
        uFile.Subject = Request["txt_subject"];
        uFile.Emergency = Request.Form["radio_emergency"];
        uFile.FileDate = Request["txt_fileDate"];
        uFile.Tag = Request["txt_tag"];
        uFile.Author = Request["txt_author"];
        uFile.GeogID = Request["txt_geogID"];
        uFile.ZTC = Request["txt_ZTC"];
        uFile.FLH = Request["txt_FLH"];
        uFile.CID = cid;
        uFile.MjID = Convert.ToInt16(dt_ct.Rows[0]["MjID"]);
        uFile.OperationUid = uc.UserUID;
        uFile.Password = uc.UserPsw;
        // After this closes, the Otherfield calls below each get their own connection.
        uFile.UpdateCatalog(ref  cnn);
        cnn.Close();

        //添加 或 修改 其他字段
        Otherfield(cid, "所属地区", "1", Request.Form["sel_area"]);
        Otherfield(cid, "移动电话", "1", Request["txt_MPNum"]);
        Otherfield(cid, "电子邮箱", "1", Request["txt_email"]);
        Otherfield(cid, "职业", "1", Request.Form["sel_vocation"]);
        Otherfield(cid, "原户籍", "1", Request.Form["sel_lastCR"]);
        Otherfield(cid, "原住址", "1", Request["txt_lastAddress"]);
        Otherfield(cid, "现住址", "1", Request["txt_nowAddress"]);
        Otherfield(cid, "来佛年度", "1", Request["txt_comeFSDate"]);

        // Reloading from the database makes the form and public fields show what was stored, not
        // what was posted.
        show();


        //完成之后输出alert
        this.Page.ClientScript.RegisterStartupScript(GetType(), "UpdRY", "<script>updFinish();</script>");
    }

    /// <summary>
    /// 删除侨众个人史料
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Del(object sender, EventArgs e)
    {
        // Del reads the id before the right check; DelRight itself reads CID from the query string
        // again.
        Int64 cid = Convert.ToInt64(Request.QueryString["CID"]);

        //没有删除权利则不执行删除
        if (!DelRight())
        {
            // Returning here skips the delFinish script, so the client gets no completion
            // callback.
            return;
        }

        GARRAVEX.DbFun.DrEdit de = new GARRAVEX.DbFun.DrEdit();
        // DrEdit handles the delete itself; no connection from this page is passed to it.
        de.DrDelCatalog(cid);

        //完成之后输出alert
        this.Page.ClientScript.RegisterStartupScript(GetType(), "DelRY", "<script>delFinish();</script>");
    }


    /// <summary>
    /// 添加其他字段
    /// </summary>
    /// <param name="ID"></param>
    /// <param name="Name"></param>
    /// <param name="OfType"></param>
    /// <param name="Value"></param>
    private void Otherfield(Int64 ID, string Name, string OfType, string Value)
    {
        // The connection is fetched per call and closed right after UpdateOtherField, so callers
        // can invoke this back to back.
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_U.Cls_UpdateOtherField uOF = new ZaltaTro.ClTo_U.Cls_UpdateOtherField();
        uOF.CID = ID;
        uOF.OperationUid = this.uc.UserUID;
        uOF.Password = this.uc.UserPsw;
        uOF.Name = Name;
        uOF.OfType = OfType;
        // Every field written from this page uses SubItems "0" and, from the callers, OfType "1".
        uOF.SubItems = "0";
        uOF.Value = Value;
        uOF.UpdateOtherField(ref cnn);

        cnn.Close();
    }

    /// <summary>
    /// 修改其他字段
    /// </summary>
    /// <param name="ID"></param>
    /// <param name="seq"></param>
    /// <param name="Value"></param>
    private void UpdOtherfieldValue(Int64 ID, Int16 seq, string Value)
    {
        // Unlike Otherfield, this targets an existing value by its sequence number, not by field
        // name.
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_U.Cls_UpdateOtherFieldValue uOF = new ZaltaTro.ClTo_U.Cls_UpdateOtherFieldValue();
        uOF.CID = ID;
        uOF.Sequence = seq;
        uOF.Value = Value;
        uOF.OperationUid = this.uc.UserUID;
        uOF.Password = this.uc.UserPsw;
        uOF.UpdateOtherFieldValue(ref cnn);

        cnn.Close();
    }

    /// <summary>
    /// 判断是否有添加权利
    /// </summary>
    /// <returns></returns>
    public bool AddRight()
    {
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        // Each right check runs its own GetRight query, so Page_Load makes two of them.
        // Convert.ToInt32 throws OverflowException for a CID beyond the Int32 range, even though
        // other methods read CID as Int64.
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);
        cnn.Close();

        return gr.CanNewFile;
    }

    /// <summary>
    /// 判断是否有删除权利
    /// </summary>
    /// <returns></returns>
    public bool DelRight()
    {
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        // Same query as AddRight; only the flag returned differs, CanDelFile here.
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);
        cnn.Close();

        return gr.CanDelFile;
    }
    /// <summary>
    /// 判断是否有更新权利
    /// </summary>
    /// <returns></returns>
    public bool UpdRight()
    {
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_G.Cls_GetRight gr = new ZaltaTro.ClTo_G.Cls_GetRight();
        // The returned CanWrite flag controls whether the update button on the registration page
        // is shown.
        gr.ID = Convert.ToInt32(Request.QueryString["CID"]);
        gr.GetRight(ref cnn);
        cnn.Close();

        return gr.CanWrite;
    }

    /// <summary>
    /// 还原修改档案信息
    /// </summary>
    private void Upd_recycle()
    {
        //获取当前ID
        Int64 cid = Convert.ToInt64(Request.QueryString["CID"]);
        // The catalog part repeats Upd: posted values plus the stored MjID.
        cnn = this.uc.GetSqlDBconn();

        //实例化对象
        ZaltaTro.ClTo_U.Cls_UpdateCatalog uFile = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();
        GARRAVEX.Catalog.CatalogBase cat_dr = new GARRAVEX.Catalog.CatalogBase();
        DataTable dt_ct = cat_dr.GetCatalog(cid);

        //获取值
        uFile.Subject = Request["txt_subject"];
        uFile.Emergency = Request.Form["radio_emergency"];
        uFile.FileDate = Request["txt_fileDate"];
        uFile.Tag = Request["txt_tag"];
        uFile.Author = Request["txt_author"];
        uFile.GeogID = Request["txt_geogID"];
        uFile.ZTC = Request["txt_ZTC"];
        uFile.FLH = Request["txt_FLH"];
        uFile.CID = cid;
        uFile.MjID = Convert.ToInt16(dt_ct.Rows[0]["MjID"]);
        uFile.OperationUid = uc.UserUID;
        uFile.Password = uc.UserPsw;

        uFile.UpdateCatalog(ref  cnn);
        cnn.Close();

        //添加/修改 其他字段.
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_area"]), Request.Form["sel_area"]);
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_email"]), Request["txt_email"]);
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_vocation"]), Request.Form["sel_vocation"]);
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_lastCR"]), Request.Form["sel_lastCR"]);
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_lastAddress"]), Request["txt_lastAddress"]);
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_nowAddress"]), Request["txt_nowAddress"]);
        // Seven fields are written here; the mobile number has no sequence entry in this method.
        UpdOtherfieldValue(cid, Convert.ToInt16(Session["seq_comeFSDate"]), Request["txt_comeFSDate"]);





        // As in Upd, the form is refilled from the database before updFinish is registered.
        show();
        //完成之后输出alert
        this.Page.ClientScript.RegisterStartupScript(GetType(), "UpdRY", "<script>updFinish();</script>");

    }
}
