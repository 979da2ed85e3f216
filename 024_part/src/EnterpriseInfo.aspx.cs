/*
 * Shows, creates, updates and deletes one enterprise record, stored as a catalog entry (subject,
 * date, keywords, file number, author) plus a set of named extra fields. With action=show on a
 * first GET, Page_Load fills the inputs and the public strings from GetCatalog and GetOtherField,
 * then hides the delete and save buttons according to the rights checks. Add, Upd and Del are
 * button handlers that read the posted form; Add and Upd write each extra field through
 * Otherfield. Every method takes the record ID from the CID query-string value. Outcomes reach the
 * browser as startup scripts calling addFinish, updFinish or delFinish.
 */
using System;
using System.Data.SqlClient;
public class TWInfoManagement_EnterpriseInfo : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected System.Web.UI.HtmlControls.HtmlInputText txt_subject;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_fileDate;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_ZTC;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_FLH;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_author;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_postCode;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_tsName;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_tsFunction;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_tsPhoneNum;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_MPNum;
    protected System.Web.UI.HtmlControls.HtmlSelect sel_runMode;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_registerFund;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_mainProduct;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_workersNum;
    protected System.Web.UI.HtmlControls.HtmlInputText txt_operationDate;
    protected System.Web.UI.WebControls.Button Button1;
    protected System.Web.UI.WebControls.Button Button3;
    protected System.Web.UI.HtmlControls.HtmlInputButton but_updEntrance;
    protected System.Web.UI.WebControls.Button Button2;
    protected System.Web.UI.HtmlControls.HtmlForm form1;
    private GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
    /// <summary>
    /// Shared by Upd, Otherfield, UpdOtherfieldValue, the rights checks and Upd_recycle; each one
    /// reassigns it from GetSqlDBconn and closes it before returning.
    /// </summary>
    private SqlConnection cnn;
    /// <summary>
    /// These public strings carry values that have no server-side input control on this page (area,
    /// select lists, radio buttons); show fills them, and they stay null whenever show did not run
    /// or the matching field row is absent.
    /// </summary>
    public string intoOperation;
    public string anAssociator;
    public string area;
    public string enterpriseProperty;
    public string businessType;
    public string investmentScale;
    public string runMode;
    /// <summary>
    /// Does work only when action equals "show" and the request is not a postback; on postbacks
    /// nothing is reloaded here, so the button handlers read the values exactly as submitted.
    /// </summary>
    protected void Page_Load(Object sender, EventArgs e)//页面加载
    {
        string action = Request.QueryString["action"];//用来判断是查看属性还是插入操
        if (action == "show")
        {
            if (!Page.IsPostBack)//是否页面提交
            {
                show();//显示具体信息
                // Each rights check opens its own connection and looks up the rights for the CID
                // in the query string, so loading the page costs two extra round trips.
                if (!DelRight())//判断是否有删除权限
                    Button3.Style.Add("display", "none");//没有则删除按钮不现实       
                if (!UpdRight())//判断是否有编辑权限
                    but_updEntrance.Style.Add("display", "none");//没有则保存按钮不显示       
            }
        }
    }
    /// <summary>
    /// Needs GetCatalog to return at least one row for CID; an empty table makes Rows[0] throw. A
    /// missing CID becomes 0 through Convert.ToInt64(null), and a non-numeric value throws
    /// FormatException.
    /// </summary>
    protected void show()//显示具体信息
    {
        long CID = Convert.ToInt64(Request.QueryString["CID"]);//获取URL传递过来的目录ID
        GARRAVEX.Catalog.CatalogBase cb = new GARRAVEX.Catalog.CatalogBase();
        System.Data.DataTable dt = cb.GetCatalog(CID);
        txt_subject.Value = Convert.ToString(dt.Rows[0]["Subject"]);//文件标题
        // Reformats the stored date to yyyy-MM-dd for the text box; a DBNull date makes
        // Convert.ToDateTime throw InvalidCastException.
        txt_fileDate.Value = Convert.ToDateTime(dt.Rows[0]["FileDate"]).ToString("yyyy-MM-dd");//公文日期
        txt_ZTC.Value = Convert.ToString(dt.Rows[0]["ZTC"]);//正题词
        txt_FLH.Value = Convert.ToString(dt.Rows[0]["FLH"]);//文件号
        txt_author.Value = Convert.ToString(dt.Rows[0]["Author"]);//收文人

        GARRAVEX.UserConn.UserConn uc = new GARRAVEX.UserConn.UserConn();
        SqlConnection myConnection = uc.GetSqlDBconn();

        ZaltaTro.ClTo_G.Cls_GetOtherField oftld = new ZaltaTro.ClTo_G.Cls_GetOtherField();
        oftld.CID = CID; ;
        oftld.OperationUid = uc.UserUID;
        oftld.Password = uc.UserPsw;
        // The connection is passed by ref and closed right after the read; the rows returned are
        // matched by name below.
        System.Data.DataTable oftDt = oftld.GetOtherField(ref myConnection);
        myConnection.Close();
        // Each extra-field row is matched on its Name column. Unknown names are ignored, a
        // repeated name leaves the value of its last row, and an input whose name is absent keeps
        // whatever value it already held.
        foreach (System.Data.DataRow row in oftDt.Rows)
        {
            string name = Convert.ToString(row["Name"]);//获取字段名
            switch (name)
            {
                case "所属地区":
                    area = Convert.ToString(row["Value"]);//所属地区
                    break;
                case "移动电话":
                    txt_MPNum.Value = Convert.ToString(row["Value"]);//移动电话
                    break;
                case "邮政编码":
                    txt_postCode.Value = Convert.ToString(row["Value"]);//邮政编码
                    break;
                case "台商姓名":
                    txt_tsName.Value = Convert.ToString(row["Value"]);//台商姓名
                    break;
                case "台商职务":
                    txt_tsFunction.Value = Convert.ToString(row["Value"]);//台商职务
                    break;
                case "台商电话":
                    txt_tsPhoneNum.Value = Convert.ToString(row["Value"]);//台商电话
                    break;
                case "台企性质":
                    enterpriseProperty = Convert.ToString(row["Value"]);//台企性质
                    break;
                case "产业类型":
                    businessType = Convert.ToString(row["Value"]);//产业类型
                    break;
                case "投资规模":
                    investmentScale = Convert.ToString(row["Value"]);//投资规模
                    break;
                case "经营方式":
                    runMode = Convert.ToString(row["Value"]);//经营方式
                    break;
                // This case and the next both write txt_registerFund, so whichever of the two rows
                // comes later in oftDt sets the displayed value.
                case "投资方式":
                    txt_registerFund.Value = Convert.ToString(row["Value"]);//投资方式
                    break;
                case "注册资金":
                    txt_registerFund.Value = Convert.ToString(row["Value"]);//注册资金
                    break;
                case "主要产品":
                    txt_mainProduct.Value = Convert.ToString(row["Value"]);//主要产品
                    break;
                case "是否投产":
                    intoOperation = Convert.ToString(row["Value"]);//是否投产
                    break;
                case "投产日期":
                    txt_operationDate.Value = Convert.ToString(row["Value"]);//投产日期
                    break;
                case "用工人数":
                    txt_workersNum.Value = Convert.ToString(row["Value"]);//用工人数
                    break;
                case "是否会员":
                    anAssociator = Convert.ToString(row["Value"]);//是否会员
                    break;

            }
        }
    }
    /// <summary>
    /// Creates a new catalog entry (kind 2, suffix .HTM) in folder CID, then stores sixteen extra
    /// fields against the ID that Add_Catalog returns, so these field names line up with the cases
    /// in show.
    /// </summary>
    protected void Add(Object sender, EventArgs e)//添加公文
    {
        // 组织添加方法
        //---------------------- 添加通用文件  --------------------------------------------------

        long CID = Convert.ToInt64(Request.QueryString["CID"]);

        // CID is 0 when the query string has no CID, because Convert.ToInt64(null) returns 0; the
        // target folder then comes from the system parameter read below.
        if (CID == 0)
        {
            GARRAVEX.System.GetQuatatix_Sys sop = new GARRAVEX.System.GetQuatatix_Sys();

            CID = Convert.ToInt64(sop.GetSysPara(uc.SerSVName, uc.SerDBName, "mireMexTWInfoEid"));
        }

        GARRAVEX.Catalog.AddFile NewDoc = new GARRAVEX.Catalog.AddFile();//定义通用文件对象

        NewDoc.Catalog.Subject = Request["txt_subject"];//文件标题
        NewDoc.Catalog.FileDate = Request["txt_fileDate"];//公文日期
        NewDoc.Catalog.ZTC = Request["txt_ZTC"];//正题词
        NewDoc.Catalog.FLH = Request["txt_FLH"];//文件号
        NewDoc.Catalog.Author = Request["txt_author"];//收文人
        NewDoc.Catalog.Kind = 2;//文件种类2为基本资料
        NewDoc.Catalog.ToFolderID = CID;//目录源ID
        NewDoc.Catalog.Suffix = ".HTM";//文件类型
        NewDoc.Catalog.Operation = "新建";//操作类型
        NewDoc.Catalog.OperationUid = uc.UserUID;
        NewDoc.Catalog.Password = uc.UserPsw;
        // NewCID is the key for every Otherfield call that follows and is also handed to the
        // client script.
        long NewCID = NewDoc.Add_Catalog();//创建文件并返回ID

        // Select and radio values are read from Request.Form only, while text inputs use the
        // Request indexer, which checks the query string before the form.
        Otherfield(NewCID, "所属地区", "1", Request.Form["sel_area"]);
        Otherfield(NewCID, "移动电话", "1", Request["txt_MPNum"]);
        Otherfield(NewCID, "邮政编码", "1", Request["txt_postCode"]);
        Otherfield(NewCID, "台商姓名", "1", Request["txt_tsName"]);
        Otherfield(NewCID, "台商职务", "1", Request["txt_tsFunction"]);
        Otherfield(NewCID, "台商电话", "1", Request["txt_tsPhoneNum"]);
        Otherfield(NewCID, "台企性质", "1", Request.Form["sel_enterpriseProperty"]);
        Otherfield(NewCID, "产业类型", "1", Request.Form["sel_businessType"]);
        Otherfield(NewCID, "投资规模", "1", Request.Form["sel_investmentScale"]);
        Otherfield(NewCID, "经营方式", "1", Request.Form["sel_runMode"]);
        Otherfield(NewCID, "注册资金", "1", Request["txt_registerFund"]);
        Otherfield(NewCID, "主要产品", "1", Request["txt_mainProduct"]);
        Otherfield(NewCID, "是否投产", "1", Request.Form["radio_intoOperation"]);
        // The type codes are passed as given: "3" for the operation date, "2" for the worker
        // count, and "1" for all other fields.
        Otherfield(NewCID, "投产日期", "3", Request["txt_operationDate"]);
        Otherfield(NewCID, "用工人数", "2", Request["txt_workersNum"]);
        Otherfield(NewCID, "是否会员", "1", Request.Form["radio_anAssociator"]);

        // The new ID is placed into the script so that addFinish receives it on the client.
        Page.ClientScript.RegisterStartupScript(GetType(), "AddDW", "<script>addFinish(" + NewCID + ");</script>");
    }
    /// <summary>
    /// Saves an existing record once the write-right check passes. It updates the catalog header,
    /// rewrites each extra field by name through Otherfield, and then calls show so that the page
    /// renders the stored state.
    /// </summary>
    protected void Upd(Object sender, EventArgs e)//修改一般公文
    {
        if (!UpdRight())//判断是否有编辑权限
            return;
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateCatalog catlog = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();

        long CID = Convert.ToInt64(Request.QueryString["CID"]);//获取URL传递过来的目录ID
        GARRAVEX.Catalog.CatalogBase cb = new GARRAVEX.Catalog.CatalogBase();
        // The current row is read only to copy its MjID below, so this update keeps the category;
        // it throws if the record no longer exists.
        System.Data.DataTable dt = cb.GetCatalog(CID);

        catlog.Subject = Request["txt_subject"];//文件标题
        catlog.FileDate = Request["txt_fileDate"];//公文日期
        catlog.ZTC = Request["txt_ZTC"];//正题词
        catlog.FLH = Request["txt_FLH"];//文件号
        catlog.Author = Request["txt_author"];//收文人
        catlog.CID = CID;//公文标识
        catlog.Emergency = "普通";//紧急程度
        catlog.MjID = Convert.ToInt16(dt.Rows[0]["MjID"]);//大类ID
        catlog.OperationUid = uc.UserUID;
        catlog.Password = uc.UserPsw;
        // UpdateCatalog receives the same credentials as every other write on this page, and the
        // connection is closed before the field loop because Otherfield replaces cnn with a new
        // connection.
        catlog.UpdateCatalog(ref cnn);

        cnn.Close();
        // Same sixteen names and type codes as in Add; each call opens and closes a separate
        // connection, so one save makes sixteen round trips.
        Otherfield(CID, "所属地区", "1", Request.Form["sel_area"]);
        Otherfield(CID, "移动电话", "1", Request["txt_MPNum"]);
        Otherfield(CID, "邮政编码", "1", Request["txt_postCode"]);
        Otherfield(CID, "台商姓名", "1", Request["txt_tsName"]);
        Otherfield(CID, "台商职务", "1", Request["txt_tsFunction"]);
        Otherfield(CID, "台商电话", "1", Request["txt_tsPhoneNum"]);
        Otherfield(CID, "台企性质", "1", Request.Form["sel_enterpriseProperty"]);
        Otherfield(CID, "产业类型", "1", Request.Form["sel_businessType"]);
        Otherfield(CID, "投资规模", "1", Request.Form["sel_investmentScale"]);
        Otherfield(CID, "经营方式", "1", Request.Form["sel_runMode"]);
        Otherfield(CID, "注册资金", "1", Request["txt_registerFund"]);
        Otherfield(CID, "主要产品", "1", Request["txt_mainProduct"]);
        Otherfield(CID, "是否投产", "1", Request.Form["radio_intoOperation"]);
        Otherfield(CID, "投产日期", "3", Request["txt_operationDate"]);
        Otherfield(CID, "用工人数", "2", Request["txt_workersNum"]);
        Otherfield(CID, "是否会员", "1", Request.Form["radio_anAssociator"]);

        // Page_Load skips show on postbacks, so this call is what refills the inputs and the
        // public strings after saving.
        show();
        Page.ClientScript.RegisterStartupScript(GetType(), "UpdDW", "<script>updFinish();</script>");
    }

    /// <summary>
    /// Deletes the record only when DelRight returns true; otherwise the handler returns silently
    /// and registers no script.
    /// </summary>
    protected void Del(Object sender, EventArgs e)//删除一般公文
    {
        if (!DelRight())//判断是否有删除权限
            return;
        long CID = Convert.ToInt64(Request.QueryString["CID"]);//获取URL传递过来的目录ID
        GARRAVEX.DbFun.DrEdit drEdit = new GARRAVEX.DbFun.DrEdit();
        drEdit.DrDelCatalog(CID);
        Page.ClientScript.RegisterStartupScript(GetType(), "DelDW", "<script>delFinish();</script>");
    }
    //插入其他字段
    private void Otherfield(long ID, string Name, string OfType, string Value)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateOtherField uoft = new ZaltaTro.ClTo_U.Cls_UpdateOtherField();
        uoft.CID = ID;
        uoft.OperationUid = uc.UserUID;
        uoft.Password = uc.UserPsw;
        uoft.Name = Name;
        uoft.OfType = OfType;
        uoft.SubItems = "0";
        uoft.Value = Value;
        uoft.UpdateOtherField(ref cnn);
        cnn.Close();
    }
    //修改其他字段
    private void UpdOtherfieldValue(long ID, short seq, string Value)
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateOtherFieldValue uoftvalue = new ZaltaTro.ClTo_U.Cls_UpdateOtherFieldValue();
        uoftvalue.CID = ID;
        uoftvalue.Sequence = seq;
        uoftvalue.Value = Value;
        uoftvalue.OperationUid = uc.UserUID;
        uoftvalue.Password = uc.UserPsw;
        uoftvalue.UpdateOtherFieldValue(ref cnn);
        cnn.Close();
    }
    //添加权限
    public bool AddRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight Right = new ZaltaTro.ClTo_G.Cls_GetRight();
        Right.ID = Convert.ToInt32(Request.QueryString["CID"]);
        Right.GetRight(ref cnn);
        cnn.Close();
        return Right.CanNewFile;
    }
    //删除权限
    public bool DelRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight Right = new ZaltaTro.ClTo_G.Cls_GetRight();
        Right.ID = Convert.ToInt32(Request.QueryString["CID"]);
        Right.GetRight(ref cnn);
        cnn.Close();
        return Right.CanDelFile;
    }
    //修改权限
    public bool UpdRight()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_G.Cls_GetRight Right = new ZaltaTro.ClTo_G.Cls_GetRight();
        Right.ID = Convert.ToInt32(Request.QueryString["CID"]);
        Right.GetRight(ref cnn);
        cnn.Close();
        return Right.CanWrite;
    }
    /// <summary>
    /// Performs the same header update as Upd but writes the extra fields by sequence numbers held
    /// in Session under seq_* keys. A missing key becomes 0 through Convert.ToInt16(null).
    /// </summary>
    private void Upd_recycle()
    {
        cnn = uc.GetSqlDBconn();
        ZaltaTro.ClTo_U.Cls_UpdateCatalog catlog = new ZaltaTro.ClTo_U.Cls_UpdateCatalog();

        long CID = Convert.ToInt64(Request.QueryString["CID"]);//获取URL传递过来的目录ID
        GARRAVEX.Catalog.CatalogBase cb = new GARRAVEX.Catalog.CatalogBase();
        System.Data.DataTable dt = cb.GetCatalog(CID);

        catlog.Subject = Request["txt_subject"];//文件标题
        catlog.FileDate = Request["txt_fileDate"];//公文日期
        catlog.ZTC = Request["txt_ZTC"];//正题词
        catlog.FLH = Request["txt_FLH"];//文件号
        catlog.Author = Request["txt_author"];//收文人
        catlog.CID = CID;//公文标识
        catlog.Emergency = "普通";//紧急程度
        catlog.MjID = Convert.ToInt16(dt.Rows[0]["MjID"]);//大类ID
        catlog.OperationUid = uc.UserUID;
        catlog.Password = uc.UserPsw;
        catlog.UpdateCatalog(ref cnn);

        cnn.Close();
        //----------------------- 修改其他字段  -------------------------------------------------------------
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_area"]), Request.Form["sel_area"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_MPNum"]), Request.Form["txt_MPNum"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_postCode"]), Request["txt_postCode"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_tsName"]), Request["txt_tsName"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_tsFunction"]), Request["txt_tsFunction"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_tsPhoneNum"]), Request["txt_tsPhoneNum"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_enterpriseProperty"]), Request.Form["sel_enterpriseProperty"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_businessType"]), Request.Form["sel_businessType"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_investmentScale"]), Request.Form["sel_investmentScale"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_runMode"]), Request.Form["sel_runMode"]);
        // This slot takes sel_investmentMode; the sequence of calls has no registered-fund entry,
        // unlike the name-based lists in Add and Upd.
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_investmentMode"]), Request.Form["sel_investmentMode"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_mainProduct"]), Request["txt_mainProduct"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_intoOperation"]), Request.Form["radio_intoOperation"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_operationDate"]), Request["txt_operationDate"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_workersNum"]), Request["txt_workersNum"]);
        UpdOtherfieldValue(CID, Convert.ToInt16(Session["seq_anAssociator"]), Request.Form["radio_anAssociator"]);

        // Refreshes the inputs from the database after the writes, as Upd does, before the
        // updFinish script runs.
        show();

        Page.ClientScript.RegisterStartupScript(GetType(), "UpdDW", "<script>updFinish();</script>");
    }
}
