/*
 * Renders a leader mailbox: a list of leaders read from an INI file next to the page, and a paged
 * grid of documents found by a date-range search, narrowed to documents whose opinion field for
 * the chosen leader is non-empty unless the leader is "all". Page_Load picks the grid, sizes its
 * pages, opens a connection, reads the sv, db and leader parameters and binds. The search result
 * is kept in Cache["dt"], and the key of that search ("leader|start|end") is kept in
 * Session["previnfo"], so a repeat request with the same leader and dates reuses it. The paging
 * handlers set startIndex and CurrentPageIndex and then rebind, and only the rows of the shown
 * page get catalog details. IniFile wraps the kernel32 profile-string calls.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Collections;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;
using GARRAVEXLibrary;
using ZaltaTro;
using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_A;

/// <summary>
/// leadermailbox 的摘要说明
/// </summary>
public class ProcessMail_leaderMailBox : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected System.Web.UI.WebControls.DataList DataList1;
    protected System.Web.UI.HtmlControls.HtmlTable Table1;
    protected System.Web.UI.WebControls.DataGrid DataGrid1;
    protected System.Web.UI.WebControls.DataGrid DataGrid2;
    protected System.Web.UI.WebControls.LinkButton LinkButton1;
    protected System.Web.UI.WebControls.LinkButton LinkButton2;
    protected System.Web.UI.WebControls.LinkButton LinkButton3;
    protected System.Web.UI.WebControls.LinkButton LinkButton4;
    protected System.Web.UI.HtmlControls.HtmlInputText txtPage;
    protected System.Web.UI.HtmlControls.HtmlInputImage goPage;
    protected System.Web.UI.HtmlControls.HtmlForm Form1;
    /// <summary>
    /// Alias set in Page_Load to DataGrid1 or DataGrid2; all paging and binding code works through
    /// it.
    /// </summary>
    protected System.Web.UI.WebControls.DataGrid DataGridT;

    /// <summary>
    /// Taken from the DispType parameter; when it is absent or 0, DataGrid1 is used, and any other
    /// value selects DataGrid2 and hides Table1.
    /// </summary>
    public byte DispType;
    /// <summary>
    /// currentPage is 1-based as shown in txtPage, while DataGridT.CurrentPageIndex is 0-based; the
    /// handlers convert between the two.
    /// </summary>
    public int pageSize, currentPage, totalPage, totalRecord;
    /// <summary>
    /// Position in the full search result of the first row to show; it must be set before
    /// BindGrid1, because CreateDataSource1 copies rows from here on.
    /// </summary>
    int startIndex;
    public int uid;
    /// <summary>
    /// leaderRN comes from the leader parameter, where "all" means no opinion filter; prevleaderRN
    /// is the leader of the last search, read back from the session.
    /// </summary>
    public string startDate, endDate, psw, lrn, dispTitle, svn, dbn, prevleaderRN, leaderRN, img;
    GARRAVEX_UserConn GARRAVEX;
    GARRAVEX_File GARRAVEX_F;

    /// <summary>
    /// Opened once per request in Page_Load, passed by ref to the lookup classes and closed in
    /// Page_Load's finally block.
    /// </summary>
    SqlConnection TempConn;
    /// <summary>
    /// Dates of the last search from Session["previnfo"]; CreateDataSource1 compares them with
    /// startDate and endDate to decide whether to search again.
    /// </summary>
    public string sdate, edate;
    /// <summary>
    /// Value of the CurPage parameter on first load; it stays 0 when absent, and 0 means the page
    /// number is not forced.
    /// </summary>
    public int curPage;

    private void Page_Load(object sender, System.EventArgs e)
    {
        try
        {
            // Any URL containing nIdx drops the saved search key and the cached table, so the next
            // bind searches again.
            if (Request.RawUrl.IndexOf("nIdx")>-1)
            {
                Session.Remove("previnfo");
                Cache.Remove("dt");
            }
            if (Request["DispType"] == null)
            {
                DataGridT = DataGrid1;
            }
            else
            {
                DispType = Convert.ToByte(Request["DispType"]);
                if (DispType == 0)
                {
                    DataGridT = DataGrid1;
                }
                else
                {
                    DataGridT = DataGrid2;
                    Table1.Visible = false;
                }
            }


            // The page size must be set before startIndex is computed from it below.
            DataGridT.PageSize = getPageSize();

            GARRAVEX_F = new GARRAVEX_File();
            GARRAVEX = new GARRAVEX_UserConn();
            TempConn = GARRAVEX.U_GetSqlDBconn();

            // The default range is the last month up to today; session or posted values can
            // replace it.
            startDate = DateTime.Now.AddMonths(-1).ToString("yyyy-MM-dd");
            endDate = DateTime.Now.ToString("yyyy-MM-dd");
            // A missing sv, db or leader parameter throws on ToString, and the catch below then
            // skips the rest of the load.
            svn = Request["sv"].ToString();
            dbn = Request["db"].ToString();
            leaderRN = Request["leader"].ToString();

            if (!Page.IsPostBack)
            {
                if (Request["CurPage"] != null)
                {
                    // Example: CurPage=3 with a page size of 10 gives startIndex (3-1)*10 = 20.
                    curPage = Convert.ToInt16(Request["CurPage"]);
                    startIndex = (curPage - 1) * DataGridT.PageSize;
                }
                if (Session["previnfo"] != null)
                {
                    // previnfo holds "leader|start|end" as written by CreateDataSource1; on first
                    // load its dates replace the defaults, so the last range is shown again.
                    prevleaderRN = Session["previnfo"].ToString().Split('|')[0];
                    sdate = Session["previnfo"].ToString().Split('|')[1];
                    edate = Session["previnfo"].ToString().Split('|')[2];
                    startDate = sdate;
                    endDate = edate;
                }

                BindGrid1();
            }
            else
            {
                if (Session["previnfo"] != null)
                {
                    prevleaderRN = Session["previnfo"].ToString().Split('|')[0];
                    sdate = Session["previnfo"].ToString().Split('|')[1];
                    edate = Session["previnfo"].ToString().Split('|')[2];
                }

                // On postback the posted date fields win over the defaults; the grid itself is
                // rebound by the paging handlers, not here.
                if (Request["startDate"] != null)
                {
                    startDate = Request["startDate"].ToString();
                }
                if (Request["endDate"] != null)
                {
                    endDate = Request["endDate"].ToString();
                }

            }

            // The leader list is rebound on every request, postback or not.
            BindGrid2();
        }
        catch { }
        finally
        {
            if (TempConn != null)
            {
                TempConn.Close();
            }
        }
    }

    /// <summary>
    /// Derives rows per page from the screen height in the session and sets dispTitle as a side
    /// effect. Example: with no HeightPixel, 345 px is used; with CategoryPic on it drops to 265,
    /// and 265/28 = 9 rows, then the count is clamped to FileMix..FileMax. Without CategoryPic it
    /// is 345/28 = 12.
    /// </summary>
    private int getPageSize()
    {
        UserConfig uConfig = new UserConfig();
        if (uConfig.CategoryPic == true)
        {
            dispTitle = "";
        }
        else
        {
            // dispTitle is an inline style attribute that hides the title when category pictures
            // are off.
            dispTitle = "style=\"display:none\"";
        }
        int height = 345;
        if (Session["HeightPixel"] != null)
        {
            height = Convert.ToInt16(Session["HeightPixel"]);
        }
        if (uConfig.CategoryPic == true)
        {
            height = height - 80;
        }
        int page = height / 28;
        if (page > uConfig.FileMax)
        {
            page = uConfig.FileMax;
        }
        if (page < uConfig.FileMix)
        {
            page = uConfig.FileMix;
        }
        return page;
    }


    private void BindGrid1()
    {
        DataGridT.DataSource = CreateDataSource1();
        DataGridT.DataBind();
    }

    private void BindGrid2()
    {
        DataList1.DataSource = CreateDataSource2();
        DataList1.DataBind();
    }

    /// <summary>
    /// Returns a DataView holding only the current page, taking the full result from a new search
    /// or the cache. A new search runs when the leader differs from the saved one, when the dates
    /// differ, or when the cached table has been evicted. Each new search also rewrites
    /// Cache["dt"], and the first and third cases rewrite Session["previnfo"], so cache and key
    /// stay paired.
    /// </summary>
    private System.Collections.ICollection CreateDataSource1()
    {
        string searchString = "";
        DataTable dt;
        if (prevleaderRN != leaderRN)//点击的领导是不前一次查询的领导
        {
            if (leaderRN != "all") //查询的领导不是ALL, 查询库中意见为该领导的写成
            {
                // The filter matches field names built from the leader's Chinese name from the INI
                // file plus a fixed suffix, and keeps only non-empty values; it is passed as is to
                // F_SuperSearch.
                searchString = ",#$#(Name Like '" + getCName() + "意见') and Value is not null and Value <> ''";
            }
            Session["previnfo"] = leaderRN + "|" + startDate + "|" + endDate;
            dt = F_SuperSearch(searchString, startDate, endDate);
            Cache["dt"] = dt;
        }
        else //点击的要案领导是前一次查询的领导
        {
            // This branch needs prevleaderRN to equal leaderRN, which only happens once previnfo
            // was read, so sdate and edate are set here.
            if (sdate.CompareTo(startDate) == 0 && edate.CompareTo(endDate) == 0) //查询的日期没有改变
            {
                dt = (DataTable)Cache["dt"];
                if (dt == null)
                {
                    // The cached table expired, so the key is cleared and the search is repeated
                    // with the same filter rules as above.
                    Cache.Remove("dt");
                    Session.Remove("previnfo");
                    if (leaderRN == "all")
                    {
                        searchString = "";
                    }
                    else
                    {
                        searchString = ",#$#(Name Like '" + getCName() + "意见') and Value is not null and Value <> ''";
                    }
                    dt = F_SuperSearch(searchString, startDate, endDate);
                    Cache["dt"] = dt;
                }
            }
            else//查询的日期改变了此时也要查询
            {
                if (leaderRN == "all")
                {
                    searchString = "";
                }
                else
                {
                    searchString = ",#$#(Name Like '" + getCName() + "意见') and Value is not null and Value <> ''";
                }
                dt = F_SuperSearch(searchString, startDate, endDate);
                Cache["dt"] = dt;
                Session["previnfo"] = leaderRN + "|" + startDate + "|" + endDate;
            }
        }

        DataView dv = new DataView();
        if (dt.Rows.Count > 0)
        {
            totalRecord = dt.Rows.Count;
            DataGridT.VirtualItemCount = totalRecord;
            pageSize = DataGridT.PageSize;
            // Rounds up: 25 rows with 10 per page gives 2 + 1 = 3 pages.
            totalPage = totalRecord / pageSize + ((totalRecord % pageSize == 0) ? 0 : 1);
            //处理分页
            if (curPage > 0)
            {
                currentPage = curPage;
                if (currentPage > totalPage && totalPage > 0)
                {
                    currentPage = totalPage;
                }
                if (currentPage < 0)
                {
                    currentPage = 1;
                }
                txtPage.Value = currentPage.ToString();
                DataGridT.CurrentPageIndex = currentPage - 1;
            }
            else
            {
                // After a new search with fewer rows, a stored page index past the end falls back
                // to the first page.
                if (DataGridT.CurrentPageIndex >= totalPage)
                {
                    DataGridT.CurrentPageIndex = 0;
                    startIndex = 0;
                    currentPage = 1;
                }
                // currentPage is still 0 when no handler set it, so it is shown as page 1.
                if (currentPage == 0)
                {
                    currentPage++;
                }
            }

            Cls_GetCatalog ctl = new Cls_GetCatalog();
            // Example: startIndex 20, page size 10, 25 rows: eIndex 30 is capped to 25, so rows 20
            // to 24 are copied.
            int eIndex = startIndex + DataGridT.PageSize;
            if (eIndex > totalRecord)
            {
                eIndex = totalRecord;
            }
            // Clone copies the schema only. Catalog details are fetched row by row for the shown
            // page alone, so the lookup cost grows with the page size, not the result size.
            DataTable dtTemp = dt.Clone();
            for (int i = startIndex; i < eIndex; i++)
            {
                DataRow dr = dt.Rows[i];
                ctl.CID = Convert.ToInt32(dr["ID"]);
                DataTable dt1 = ctl.GetCatalog(ref TempConn);
                if (dt1 != null)
                {
                    if (dt1.Rows.Count > 0)
                    {
                        // dr belongs to the cached table, so the filled Subject, FileDate, Tag and
                        // FileNo stay on it for later requests that reuse the cache.
                        dr["Subject"] = dt1.Rows[0]["Subject"].ToString();
                        dr["FileDate"] = Convert.ToDateTime(dt1.Rows[0]["FileDate"]);
                        dr["Tag"] = dt1.Rows[0]["Tag"].ToString();
                        dr["FileNo"] = dt1.Rows[0]["FileNo"].ToString();
                        // AcceptChanges marks the row unchanged before ImportRow copies its values
                        // and state into the page table.
                        dr.AcceptChanges();
                    }
                }
                // Rows without a catalog match are still shown, with the added columns left empty.
                dtTemp.ImportRow(dr);
            }
            dv = new DataView(dtTemp);
        }
        else
        {
            // An empty result binds an empty view as page 1 of 1.
            currentPage = 1;
            totalPage = 1;
            DataGridT.CurrentPageIndex = currentPage - 1;
        }
        return dv;
    }

    /// <summary>
    /// Builds the leader list for DataList1 from ListLeader entries of the form "RegName,CName".
    /// Those entries always contain the comma that ListLeader adds, so index 1 exists; a name that
    /// itself holds a comma is split at its first comma.
    /// </summary>
    private System.Collections.ICollection CreateDataSource2()
    {
        string[] leaderList = new string[] { };
        leaderList = ListLeader(leaderRN);

        DataTable dt = new DataTable();
        dt.Columns.Add(new DataColumn("RegName", typeof(string)));
        dt.Columns.Add(new DataColumn("CName", typeof(string)));
        for (int i = 0; i < leaderList.Length; i++)
        {
            DataRow dr = dt.NewRow();
            dr[0] = leaderList[i].Split(',')[0];
            dr[1] = leaderList[i].Split(',')[1];
            dt.Rows.Add(dr);
        }
        return new DataView(dt);
    }

    /// <summary>
    /// Cuts text to a display width where each CJK ideograph (U+4E00 to U+9FA5) counts 2 and any
    /// other char counts 1, adding "..." once the width exceeds length. Example: "ab中文cd" with
    /// length 4: a=1, b=2, 中=4, 文=6 &gt; 4, giving "ab中文...". The char that crosses the limit is
    /// kept.
    /// </summary>
    private static string SubString(string stringToSub, int length)
    {
        Regex regex = new Regex("[\u4e00-\u9fa5]+", RegexOptions.Compiled);

        char[] stringChar = stringToSub.ToCharArray();

        StringBuilder sb = new StringBuilder();

        int nLength = 0;

        string sNewString = stringToSub;

        for (int i = 0; i < stringChar.Length; i++)
        {
            if (regex.IsMatch((stringChar[i]).ToString()))
            {
                sb.Append(stringChar[i]);
                nLength += 2;
            }
            else
            {
                sb.Append(stringChar[i]);
                nLength = nLength + 1;
            }

            sNewString = sb.ToString();

            if (nLength > length)
            {
                sNewString = sb.ToString() + "...";
                break;
            }

        }

        return sNewString;
    }

    /// <summary>
    /// Reads the extra field with the given sequence for document cid and returns the Value of its
    /// first row, or "" when there is none. It HTML-encodes the text before turning \r into
    /// &lt;br&gt;, so only the added breaks stay markup. With l = -1 the text is not shortened.
    /// </summary>
    public string getBatchContent(int cid, short seq, int l)
    {
        Cls_GetOtherField ctl = new Cls_GetOtherField();
        ctl.OperationUid = GARRAVEX.UserUID;
        ctl.Password = GARRAVEX.UserPsw;
        ctl.Sequence = seq;
        ctl.CID = cid;
        DataTable dt = ctl.GetOtherField(ref TempConn);
        string content = "";
        if (dt != null)
        {
            if (dt.Rows.Count > 0)
                content = dt.Rows[0]["Value"].ToString();
        }
        content = HttpUtility.HtmlEncode(content).Replace("\r", "<br>");
        if (l != -1)
        {
            content = SubString(content, l);
        }
        return content;
    }

    /// <summary>
    /// Builds a link that opens ReadFile.aspx in a new window, with sv and db URL-encoded; subject
    /// is inserted unchanged.
    /// </summary>
    public string Subject(int cid, string subject)
    {
        return "<a href=\"ReadFile.aspx?sv=" + HttpUtility.UrlEncode(svn) + "&db=" + HttpUtility.UrlEncode(dbn) + "&cid=" + cid + "\" target=\"_blank\">" + subject + "</a>";
    }

    /// <summary>
    /// Highlights the row of the leader now selected; a DBNull name becomes "", so it only matches
    /// an empty leaderRN.
    /// </summary>
    public string BackGroundStyle(object objn)
    {
        string leaderRn = "";
        if (!Convert.IsDBNull(objn))
        {
            leaderRn = objn.ToString();
        }

        string strt = "bgcolor = '#FFFFFF'";
        if (leaderRN == leaderRn)//leaderRN为当前选择的领导
        {
            strt = "background='images/email_15.jpg'";
        }
        return strt;
    }

    /// <summary>
    /// Same match as BackGroundStyle, returning an inline font style instead of a background
    /// attribute.
    /// </summary>
    public string fontStyle(object objn)
    {
        string leaderRn = "";
        if (!Convert.IsDBNull(objn))
        {
            leaderRn = objn.ToString();
        }

        string strt = "color:#00349a";
        if (leaderRN == leaderRn)//leaderRN为当前选择的领导
        {
            strt = "FONT-WEIGHT: bold;color:#ff6000";
        }
        return strt;
    }

    /// <summary>
    /// First page: index 0, startIndex 0, and txtPage shows 1.
    /// </summary>
    private void LinkButton1_ServerClick(object sender, System.EventArgs e)
    {
        pageSize = DataGridT.PageSize;
        totalPage = DataGridT.PageCount;
        currentPage = 1;
        startIndex = 0;
        txtPage.Value = currentPage.ToString();
        DataGridT.CurrentPageIndex = 0;
        BindGrid1();
    }

    /// <summary>
    /// Previous page: CurrentPageIndex 2 becomes 1, startIndex becomes 1*pageSize and txtPage shows
    /// 2; index 0 stays 0.
    /// </summary>
    private void LinkButton2_ServerClick(object sender, System.EventArgs e)
    {
        pageSize = DataGridT.PageSize;
        totalPage = DataGridT.PageCount;
        currentPage = DataGridT.CurrentPageIndex;
        if (currentPage <= 0)
        {
            currentPage = 0;
        }
        else
        {
            currentPage--;
        }

        DataGridT.CurrentPageIndex = currentPage;
        startIndex = currentPage * pageSize;
        currentPage++;
        txtPage.Value = currentPage.ToString();
        BindGrid1();
    }

    /// <summary>
    /// Next page, stopping at the last index: with PageCount 3, index 1 becomes 2 and index 2 stays
    /// 2.
    /// </summary>
    private void LinkButton3_ServerClick(object sender, System.EventArgs e)
    {
        pageSize = DataGridT.PageSize;
        totalPage = DataGridT.PageCount;
        currentPage = DataGridT.CurrentPageIndex;
        if (currentPage >= totalPage - 1)
        {
            currentPage = totalPage - 1;
        }
        else
        {
            currentPage++;
        }

        DataGridT.CurrentPageIndex = currentPage;
        startIndex = currentPage * pageSize;
        currentPage++;
        txtPage.Value = currentPage.ToString();
        BindGrid1();
    }

    /// <summary>
    /// Last page: with PageCount 3, the index is 2, startIndex is 2*pageSize and txtPage shows 3.
    /// </summary>
    private void LinkButton4_ServerClick(object sender, System.EventArgs e)
    {
        pageSize = DataGridT.PageSize;
        totalPage = DataGridT.PageCount;
        currentPage = totalPage - 1;
        DataGridT.CurrentPageIndex = currentPage;
        startIndex = currentPage * pageSize;
        currentPage = totalPage;
        txtPage.Value = currentPage.ToString();

        BindGrid1();
    }

    /// <summary>
    /// Goes to the 1-based number typed in txtPage. Example with 3 pages: "2" gives index 1 and
    /// startIndex pageSize; "5" gives the last index 2; "0" gives index 0. Non-digit input goes to
    /// the first page.
    /// </summary>
    private void goPage_ServerClick(object sender, System.Web.UI.ImageClickEventArgs e)
    {
        pageSize = DataGridT.PageSize;
        totalPage = DataGridT.PageCount;
        if (IsNumeric(txtPage.Value))
        {
            currentPage = Convert.ToInt16(txtPage.Value);
            if (currentPage >= totalPage)
            {
                currentPage = totalPage - 1;
                DataGridT.CurrentPageIndex = currentPage;
            }
            else
            {
                if (currentPage < 1)
                {
                    currentPage = 0;
                    DataGridT.CurrentPageIndex = currentPage;
                }
                else
                {
                    currentPage--;
                    DataGridT.CurrentPageIndex = currentPage;
                }
            }
            startIndex = currentPage * pageSize;
        }
        else  //输入非数字
        {
            DataGridT.CurrentPageIndex = 0;
            startIndex = 0;
        }
        // currentPage holds the 0-based index at this point, so it is bumped back to the 1-based
        // display value.
        currentPage++;
        txtPage.Value = currentPage.ToString();
        BindGrid1();//绑定Grid1
    }

    //根据职务查询拟要案的领导中文姓名
    public string getCName()
    {
        FileInfo getPath = new FileInfo(HttpContext.Current.Request.PhysicalPath);
        String filePath = getPath.DirectoryName;
        filePath = filePath + "\\SysInitVal.ini";
        string leaderCName = ZaltaTro.ClToMod.sGetINI(filePath, "CB_Leader", leaderRN, "");
        return leaderCName.Trim();
    }

    /// <summary>
    /// Accepts only ASCII digits 0 to 9, with no sign or decimal point; null or empty gives false.
    /// Non-ASCII chars are encoded as '?' and so are rejected as well.
    /// </summary>
    private bool IsNumeric(String str)   //判断是否是数字
    {
        ASCIIEncoding ascii = new ASCIIEncoding();
        if (str == null || str.Length == 0)
        {
            return false;
        }
        else
        {
            byte[] bytestr = ascii.GetBytes(str);
            foreach (byte c in bytestr)
            {
                if (c < 48 || c > 57)
                {
                    return false;
                }
            }
        }
        return true;
    }

    //文件图标
    public string fileGimg(String suffix, Int16 mode, Int16 children, Int16 kind)
    {
        // Passes the file type arguments to F_GetImg with an empty last argument.
        return GARRAVEX_F.F_GetImg(suffix, mode, children, kind, "");
    }

    /// <summary>
    /// 获取中心领导
    /// </summary>
    public string[] ListLeader(string regName)
    {
        // A null key is passed, and the result is split on '\0', so it is treated as a
        // null-separated list of key names under CB_Leader.
        FileInfo getPath = new FileInfo(HttpContext.Current.Request.PhysicalPath);
        String filePath = getPath.DirectoryName;
        filePath = filePath + "\\SysInitVal.ini";
        string allLeader = ZaltaTro.ClToMod.sGetINI(filePath, "CB_Leader", null, "");
        string[] value = allLeader.Split('\0');
        ArrayList list = new ArrayList();
        // Area is the comma-separated value of key avr. IndexOf tests are substring matches, so a
        // name contained in a longer name in Area also counts.
        string Area = getRegVal("avr");
        // When the requested leader is the current user and is in Area, all names are listed
        // except the last two split pieces, and then those in Area after its first item are
        // removed. When that user is not in Area, only the user's own entry is returned.
        if (regName == GARRAVEX.UserName)
        {
            if (Area.IndexOf(regName.Trim()) > -1)
            {
                string one = "";
                for (int i = 0; i < value.Length - 2; i++)
                {
                    one = getRegVal(value[i]);
                    list.Add(value[i] + "," + one);
                }

                string[] temp2 = Area.Split(',');
                string second = "";
                if (temp2.Length > 0)
                {
                    if (temp2[0] == regName)
                    {
                        for (int m = 1; m < temp2.Length; m++)
                        {
                            second = temp2[m] + "," + getRegVal(temp2[m]);
                            // Remove only drops an entry whose whole "name,value" text matches;
                            // names not in the list are ignored.
                            list.Remove(second);
                        }
                    }
                    else
                    {
                        for (int m = 1; m < temp2.Length; m++)
                        {
                            second = temp2[m] + "," + getRegVal(temp2[m]);
                            list.Remove(second);
                        }
                    }

                }

            }
            else
            {
                string one = "";
                for (int j = 0; j < value.Length; j++)
                {
                    if (regName == value[j])
                    {
                        one = getRegVal(value[j]);
                        list.Add(value[j] + "," + one);
                        break;
                    }

                }

            }
        }
        else if (Area.IndexOf(GARRAVEX.UserName) > -1)
        {
            string one = "";
            for (int i = 0; i < value.Length - 2; i++)
            {
                one = getRegVal(value[i]);
                list.Add(value[i] + "," + one);
            }
            string[] temp2 = Area.Split(',');
            string second = "";
            if (temp2.Length > 0)
            {
                if (temp2[0] == GARRAVEX.UserName)
                {
                    for (int m = 1; m < temp2.Length; m++)
                    {
                        second = temp2[m] + "," + getRegVal(temp2[m]);
                        list.Remove(second);
                    }
                }
                else
                {
                    for (int m = 1; m < temp2.Length; m++)
                    {
                        second = temp2[m] + "," + getRegVal(temp2[m]);
                        list.Remove(second);
                    }
                }

            }
        }
        return ((string[])list.ToArray(typeof(string)));
    }

    /// <summary>
    /// Returns the value of one CB_Leader key from SysInitVal.ini beside the requested page, or ""
    /// as the default.
    /// </summary>
    public static string getRegVal(string SignInPara)
    {
        FileInfo getPath = new FileInfo(HttpContext.Current.Request.PhysicalPath);
        String filePath = getPath.DirectoryName;
        filePath = filePath + "\\SysInitVal.ini";
        return ZaltaTro.ClToMod.sGetINI(filePath, "CB_Leader", SignInPara, "");
    }

    /// <summary>
    /// Runs the search over the date range, ordered by FileDate descending, with null chars
    /// stripped from the key. It then adds four empty columns that CreateDataSource1 fills for the
    /// shown page. The column added as FileNO is written there as FileNo, which DataTable resolves
    /// because its column lookup falls back to a case-insensitive match.
    /// </summary>
    private DataTable F_SuperSearch(String SearchKey, String sDate, String eDate)
    {
        DataTable dt;
        Cls_AllFind ctl = new Cls_AllFind();
        ctl.Catalog = 1;
        ctl.CateGory = 0;
        ctl.FullText = 0;
        ctl.KeyX = SearchKey.Replace("\0", "");
        ctl.OtherField = 1;
        ctl.T1 = sDate;
        ctl.T2 = eDate;
        ctl.XML = -888;
        ctl.StrOrder = "FileDate Desc";
        ctl.OperationUid = GARRAVEX.UserUID;
        ctl.Password = GARRAVEX.UserPsw;
        dt = ctl.AllFind(ref TempConn);
        dt.Columns.Add(new DataColumn("Subject", typeof(String)));
        dt.Columns.Add(new DataColumn("FileDate", typeof(DateTime)));
        dt.Columns.Add(new DataColumn("Tag", typeof(String)));
        dt.Columns.Add(new DataColumn("FileNO", typeof(String)));
        return dt;
    }

    #region Web 窗体设计器生成的代码
    override protected void OnInit(EventArgs e)
    {
        //
        // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        //
        InitializeComponent();
        // Handlers, including Load, are wired by InitializeComponent before base.OnInit runs, so
        // they are attached before the page raises Load.
        base.OnInit(e);
    }

    /// <summary>
    /// 设计器支持所需的方法 - 不要使用代码编辑器修改
    /// 此方法的内容。
    /// </summary>
    private void InitializeComponent()
    {
        this.DataGrid2.SelectedIndexChanged += new System.EventHandler(this.DataGrid2_SelectedIndexChanged);
        this.LinkButton1.Click += new EventHandler(this.LinkButton1_ServerClick);
        this.LinkButton2.Click += new EventHandler(this.LinkButton2_ServerClick);
        this.LinkButton3.Click += new EventHandler(this.LinkButton3_ServerClick);
        this.LinkButton4.Click += new EventHandler(this.LinkButton4_ServerClick);
        this.goPage.ServerClick += new System.Web.UI.ImageClickEventHandler(this.goPage_ServerClick);
        this.Load += new System.EventHandler(this.Page_Load);
    }
    #endregion
    private void DataGrid2_SelectedIndexChanged(object sender, System.EventArgs e)
    {

    }
}

//读写Ini文件
public class IniFile     //可单独定义文件，然后调用
{
    /// <summary>
    /// 写INI文件 
    /// </summary>
    [System.Runtime.InteropServices.DllImport("kernel32")]
    static extern long WritePrivateProfileString(string section, string key, string val, string filePath);
    /// <summary>
    /// 读INI文件 
    /// </summary>
    [System.Runtime.InteropServices.DllImport("kernel32")]
    static extern int GetPrivateProfileString(string section, string key, string defVal, System.Text.StringBuilder retVal, int size, string filePath);

    /// <summary>
    /// This overload gets the raw ANSI bytes, so null separators inside the value (such as a list
    /// of key names) are kept.
    /// </summary>
    [System.Runtime.InteropServices.DllImport("kernel32")]
    static extern int GetPrivateProfileString(string section, string key, string defVal, byte[] retVal, int size, string filePath);
    /// <summary>
    /// Full path of the INI file that every call reads or writes.
    /// </summary>
    public string Path; //INI文件名   

    //类的构造函数，传递INI文件名    
    public IniFile(string path)
    {
        Path = path;
    }

    //写INI文件    
    public void IniWriteValue(string section, string key, string iValue)
    {
        // Writes the value under the section and key, creating the entry when it is missing.
        WritePrivateProfileString(section, key, iValue, Path);
    }

    //读INI文件    
    public string IniReadValue(string section, string key)
    {
        // The buffer is 255 chars, so a longer value comes back cut off; a missing key gives "".
        System.Text.StringBuilder temp = new System.Text.StringBuilder(255);
        GetPrivateProfileString(section, key, "", temp, 255, Path);
        return temp.ToString();
    }
    public byte[] IniReadValues(string section, string key)
    {
        // The whole 255-byte buffer is returned with its unused bytes left at zero, so the caller
        // must find where the data ends.
        byte[] temp = new byte[255];
        GetPrivateProfileString(section, key, "", temp, 255, Path);
        return temp;
    }
}
