/*
 * Runs a catalog search by filling a ZaltaTro.ClTo_F.Cls_FindCatalog finder with one search key
 * across many fields. It executes that finder on a SQL Server connection from the base class's
 * GetSqlDBconn. The year-count overload only turns a number of years into a date range and
 * delegates to the range overload. SearchValue keeps a search's parameters in the ASP.NET session
 * under keys prefixed Old_, so they persist across requests of the same session.
 */
using System;
using static ZaltaTro.ClTo_F;
using System.Data;
using System.Data.SqlClient;
using System.Web;
namespace GARRAVEX.Catalog
{
    public class Search_Aptitude : CatalogBase
    {
        public Search_Aptitude()
        { }

        //利用timePar構造出來的資料檢索使用
        public DataTable AptitudeSearch(long CID, string SearKey, bool OtherField, bool CateGory, bool Entry, bool FullText, int Year, string OrderStr)
        {
            string T1;//檢索的起始時間
            string T2;//檢索的終止時間
            DateTime aTime = DateTime.Now;
            // The range counts 365 days per year and ignores leap days: Year 2 goes back 730 days,
            // and Year 0 gives the same day for both ends. Both ends are short-date text in the
            // current culture.
            DateTime bTime = aTime.AddDays(-365 * Year);
            T1 = bTime.ToShortDateString();
            T2 = DateTime.Now.ToShortDateString();
            return AptitudeSearch(CID, SearKey, OtherField, CateGory, Entry, FullText, T1, T2, OrderStr);
        }


        //利用timePar按時間範圍來檢索
        public DataTable AptitudeSearch(long CID, string SearKey, bool OtherField, bool CateGory, bool Entry, bool FullText, string T1, string T2, string OrderStr)//檢索關鍵字串,檢索地點目錄,檢索對象
        {
            ZaltaTro.ClTo_F.Cls_FindCatalog finder = new ZaltaTro.ClTo_F.Cls_FindCatalog();
            // The same key is searched in Subject, Tag, Author, ZTC, FLH and Description. FullText
            // and the OF11/OF12 pair are added only when their flags are set.
            finder.Subject = SearKey;
            finder.FolderID = CID;
            finder.Tag = SearKey;
            finder.Author = SearKey;
            finder.ZTC = SearKey;
            finder.FLH = SearKey;
            finder.Description = SearKey;
            finder.RightCode = 4;
            finder.TimeAfter = T1;
            finder.TimeBefore = T2;
            if (FullText)
            {
                finder.FullText = SearKey;
            }
            if (OtherField)
            {
                finder.OF11 = "!@#$%";
                finder.OF12 = SearKey;
            }
            finder.IsAndOR = 3;//AndOR指標
            // Entry != false is just Entry. Both flags give ARC 6, CateGory alone gives 4, and any
            // call with CateGory false gives 5 whatever Entry is.
            if (CateGory && Entry != false)//檢索的種類
            {
                finder.ARC = 6;
            }
            else if (CateGory && !Entry)
            {
                finder.ARC = 4;
            }
            else
            {
                finder.ARC = 5;
            }
            finder.XML = -888;
            //排序要求
            finder.StrOrder = OrderStr;
            SqlConnection dbcon = new SqlConnection();
            dbcon = GetSqlDBconn();
            // dbcon is passed by ref, so FindCatalog may replace it; Close and the null reset act
            // on whatever it holds afterwards.
            DataTable dt = finder.FindCatalog(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }
    }

    /// <summary>
    /// Holds no fields: every property goes straight to HttpContext.Current.Session, so all copies
    /// of the struct share the same values and need a live session. Unset keys read back as 0,
    /// false or an empty string through Convert.
    /// </summary>
    public struct SearchValue
    {
        public long CID
        {
            get
            {
                // Convert.ToInt64 throws if a non-numeric value was stored under this key; the
                // setter always stores a long.
                return Convert.ToInt64(System.Web.HttpContext.Current.Session["Old_CID"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_CID"] = value;
            }
        }
        //SearKey 搜尋字串
        public string SearKey
        {
            get
            {
                return Convert.ToString(System.Web.HttpContext.Current.Session["Old_SearKey"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_SearKey"] = value;
            }
        }
        //OnlyArchive 只歸檔
        public bool OnlyArchive
        {
            get
            {
                return Convert.ToBoolean(System.Web.HttpContext.Current.Session["Old_OnlyArchive"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_OnlyArchive"] = value;
            }
        }
        //OnlyNOArchive只搜草稿
        public bool OnlyNOArchive
        {
            get
            {
                return Convert.ToBoolean(System.Web.HttpContext.Current.Session["Old_OnlyNOArchive"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_OnlyNOArchive"] = value;
            }
        }
        //OtherField 其它欄位
        public bool OtherField
        {
            get
            {
                return Convert.ToBoolean(System.Web.HttpContext.Current.Session["Old_OtherField"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_OtherField"] = value;
            }
        }
        //CateGory 種類
        public bool CateGory
        {
            get
            {
                return Convert.ToBoolean(System.Web.HttpContext.Current.Session["Old_CateGory"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_CateGory"] = value;
            }
        }
        //Entry 條目
        public bool Entry
        {
            get
            {
                return Convert.ToBoolean(System.Web.HttpContext.Current.Session["Old_Entry"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_Entry"] = value;
            }
        }
        //FullText 全文檢索
        public bool FullText
        {
            get
            {
                return Convert.ToBoolean(System.Web.HttpContext.Current.Session["Old_FullText"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_FullText"] = value;
            }
        }
        //T1 變更起始日期
        public string T1
        {
            get
            {
                return Convert.ToString(System.Web.HttpContext.Current.Session["Old_T1"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_T1"] = value;
            }
        }
        //T2 變更終止日期
        public string T2
        {
            get
            {
                return Convert.ToString(System.Web.HttpContext.Current.Session["Old_T2"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_T2"] = value;
            }
        }
        //排序Order By語法，如果為""即是置頂及修改日期（SearchRun.aspx中寫），也可改變為屬性欄位，順序等
        public string OrderBy
        {
            get
            {
                return Convert.ToString(System.Web.HttpContext.Current.Session["Old_OrderBy"]);
            }
            set
            {
                System.Web.HttpContext.Current.Session["Old_OrderBy"] = value;
            }
        }
    }
}
