/*
 * Builds an HTML pager string made of first and back-ten links, up to seven numbered page links
 * around the current page, and forward-ten and last links. Each link points back to the current
 * request path with a zero-based PageNo, followed by the caller's extra query text, the SV and DB
 * names from a new GARRAVEX_UserConn, and the CID forwarded from the current request. Pages are
 * shown one-based, and the current page is bold text rather than a link. HttpContext.Current must
 * be available when this runs.
 */
using System;
using System.Web;
using ZaltaTro;
namespace GARRAVEXLibrary.PageCh
{
    /// <summary>
    /// 自定义分页
    /// </summary>
    public class AllowCoustomPaging
    {
        #region 构造函数
        public AllowCoustomPaging()
        {
        }
        #endregion

        #region 设置分页代码
        /// <summary>
        /// 设置分页代码
        /// </summary>
        /// <param name="PageCount">总页数</param>
        /// <param name="CurrentPageIndex">当前页码</param>
        /// <param name="UrlStr">其他参数</param>
        /// <returns>分页代码</returns>
        public string SetAllowCustomPaging(int PageCount, int CurrentPageIndex, string UrlStr)
        {
            // The query string is cut off RawUrl, so /list.aspx?PageNo=2 becomes /list.aspx.
            // Single quotes are percent-encoded because every href is written inside single
            // quotes.
            string PageStr = HttpContext.Current.Request.RawUrl;
            int PathIndex = PageStr.IndexOf("?");
            if (PathIndex == -1)
            {
                PathIndex = PageStr.Length;
            }
            string TempUrlStr = PageStr.Substring(0, PathIndex).Replace("'", "%27");
            GARRAVEX_UserConn GARRAVEX_UsCon_Url = new GARRAVEX_UserConn();
            // UrlStr is appended directly after the PageNo value, so it must be empty or start
            // with &.
            UrlStr = UrlStr + "&SV=" + GARRAVEX_UsCon_Url.SerSVName + "&DB=" + GARRAVEX_UsCon_Url.SerDBName;
            // The incoming CID is URL-encoded and forwarded. A missing or empty CID becomes CID=0.
            if (!string.IsNullOrEmpty(HttpContext.Current.Request.QueryString["CID"]))
            {
                UrlStr = UrlStr + "&CID=" + HttpUtility.UrlEncode(HttpContext.Current.Request.QueryString["CID"]).Replace("'", "%27");
            }
            else
            {
                UrlStr = UrlStr + "&CID=0";
            }
            string PrePageCho = string.Empty;
            string NumPageCho = string.Empty;
            string NextPageCho = string.Empty;

            short Temp1;
            short Temp2;
            int Temp;

            PrePageCho = "<a href='" + TempUrlStr + "?PageNo=0" + UrlStr + "'><img src='Images/first.gif' border='0' title='回到首页'></a> ";
            // The target is simply the current index minus ten, so index 14 links to PageNo=4.
            PrePageCho = PrePageCho + "<a href='" + TempUrlStr + "?PageNo=" + (CurrentPageIndex - 10).ToString() + "" + UrlStr + "'><img src='Images/up.gif' border='0' title='前10页'></a> ";


            #region 控制页码
            // Near the start, indices 0 to 6 are listed and clipped to PageCount. With PageCount 4
            // and index 2 this gives [1] [2] 3 [4], with 3 in bold.
            if (CurrentPageIndex <= 3)
            {
                for (Temp1 = 0; Temp1 <= 6; Temp1++)
                {
                    if (Temp1 <= PageCount - 1 & Temp1 >= 0)
                    {
                        if (Temp1 == CurrentPageIndex)
                        {
                            NumPageCho = NumPageCho + "<b>" + (CurrentPageIndex + 1).ToString() + "</b> ";
                        }
                        else
                        {
                            NumPageCho = NumPageCho + "<a href='" + TempUrlStr + "?PageNo=" + Temp1 + "" + UrlStr + "'>[" + (Temp1 + 1).ToString() + "]</a> ";
                        }
                    }
                }
            }
            else if (CurrentPageIndex + 3 >= PageCount - 1)
            {
                for (Temp2 = 0; Temp2 <= 6; Temp2++)
                {
                    if ((PageCount - 7 + Temp2 <= PageCount - 1) & (PageCount - 7 + Temp2 >= 0))
                    {
                        if (PageCount - 7 + Temp2 == CurrentPageIndex)
                        {
                            NumPageCho = NumPageCho + "<b>" + (CurrentPageIndex + 1).ToString() + "</b> ";
                        }
                        else
                        {
                            NumPageCho = NumPageCho + "<a href='" + TempUrlStr + "?PageNo=" + (PageCount - 7 + Temp2) + "" + UrlStr + "'>[" + (PageCount - 6 + Temp2).ToString() + "]</a> ";
                        }
                    }
                }
            }
            else
            {
                // In the middle, index-3 to index+3 stay within range because the two branches
                // above have already ruled out both edges. For example, index 10 of 20 pages shows
                // indices 7 to 13 as pages 8 to 14.
                for (Temp = CurrentPageIndex - 3; Temp <= CurrentPageIndex + 3; Temp++)
                {
                    if (Temp == CurrentPageIndex)
                    {
                        NumPageCho = NumPageCho + "<b>" + (CurrentPageIndex + 1).ToString() + "</b> ";
                    }
                    else
                    {
                        NumPageCho = NumPageCho + "<a href='" + TempUrlStr + "?PageNo=" + Temp + "" + UrlStr + "'>[" + (Temp + 1).ToString() + "]</a> ";
                    }
                }
            }
            #endregion


            // Jumps ten pages forward from the current index, so index 4 links to PageNo=14.
            NextPageCho = NextPageCho + "<a href='" + TempUrlStr + "?PageNo=" + (CurrentPageIndex + 10).ToString() + "" + UrlStr + "'><img src='Images/down.gif' border='0' title='后10页'></a> ";
            // The last-page link always targets PageCount-1, the final zero-based index.
            NextPageCho = NextPageCho + "<a href='" + TempUrlStr + "?PageNo=" + (PageCount - 1).ToString() + "" + UrlStr + "'><img src='Images/last.gif' border='0' title='转到尾页'></a> ";

            return PrePageCho + NumPageCho + NextPageCho;
        }
        #endregion
    }
}
