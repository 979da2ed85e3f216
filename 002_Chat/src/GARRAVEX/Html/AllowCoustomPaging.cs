/*
 * Builds an HTML paging bar whose links point back to the current page's path. It has first and
 * back-ten buttons, up to seven numbered pages around the current one, and forward-ten and last
 * buttons. Each link carries the caller's query text plus server, database and CID parameters.
 */
namespace GARRAVEX.Html
{
    using System;
    using System.Web;

    public class AllowCoustomPaging : GARRAVEX.UserConn.UserConn
    {
        public string SetAllowCustomPaging(int PageCount, int CurrentPageIndex, string UrlStr)
        {
            // Keeps the path before any '?', or the whole raw URL when there is none, and
            // attribute-encodes it for the href.
            int index = HttpContext.Current.Request.RawUrl.IndexOf("?");
            if (index == -1)
            {
                index = HttpContext.Current.Request.RawUrl.Length;
            }
            string TempUrlStr = HttpUtility.HtmlAttributeEncode(HttpContext.Current.Request.RawUrl.Substring(0, index));
            string PrePageCho = string.Empty;
            string NumPageCho = string.Empty;
            string NextPageCho = string.Empty;
            // UrlStr is appended right after the PageNo value, so the caller's text should be
            // empty or begin with '&'.
            UrlStr = UrlStr + "&SV=" + base.SerSVName + "&DB=" + base.SerDBName;
            // A missing CID makes QueryString return null, which is not "". UrlEncode of null
            // yields null, giving "&CID=" with no value; only an explicit empty CID gets "&CID=0".
            if (HttpContext.Current.Request.QueryString["CID"] != "")
            {
                UrlStr = UrlStr + "&CID=" + HttpUtility.UrlEncode(HttpContext.Current.Request.QueryString["CID"]);
            }
            else
            {
                UrlStr = UrlStr + "&CID=0";
            }
            PrePageCho = PrePageCho + "<a href='" + TempUrlStr + "?PageNo=0" + UrlStr + "'><img src='Images/first.gif' border='0' title='回到首页'></a> ";
            // The back-ten target is not limited to the page range: from page index 4 it links to
            // PageNo=-6. The forward-ten link likewise may pass PageCount-1.
            PrePageCho = PrePageCho + "<a href='" + TempUrlStr + "?PageNo=" + ((CurrentPageIndex - 10)).ToString() + "" + UrlStr + "'><img src='Images/up.gif' border='0' title='前10页'></a> ";
            // Near the start, indices 0 to 6 are shown, dropping any at or past PageCount; the
            // current page is bold and shown 1-based.
            if (CurrentPageIndex <= 3)
            {
                for (short i = 0; i <= 6; i = (short)(i + 1))
                {
                    if ((i <= (PageCount - 1)) && (i >= 0))
                    {
                        if (i == CurrentPageIndex)
                        {
                            NumPageCho = NumPageCho + "<b>" + ((CurrentPageIndex + 1)).ToString() + "</b> ";
                        }
                        else
                        {
                            NumPageCho = NumPageCho + "<a href='" + TempUrlStr + "?PageNo=" + i + "" + UrlStr + "'>[" + ((i + 1)).ToString() + "]</a> ";
                        }
                    }
                }
            }
            else if ((CurrentPageIndex + 3) >= (PageCount - 1))
            {
                for (short j = 0; j <= 6; j = (short)(j + 1))
                {
                    if ((((PageCount - 7) + j) <= (PageCount - 1)) && (((PageCount - 7) + j) >= 0))
                    {
                        if (((PageCount - 7) + j) == CurrentPageIndex)
                        {
                            NumPageCho = NumPageCho + "<b>" + ((CurrentPageIndex + 1)).ToString() + "</b> ";
                        }
                        else
                        {
                            NumPageCho = NumPageCho + "<a href='" + TempUrlStr + "?PageNo=" + ((PageCount - 7) + j) + "" + UrlStr + "'>[" + ((PageCount - 6) + j) + "]</a> ";
                        }
                    }
                }
            }
            else
            {
                // In the middle, the window is current-3 to current+3. With current index 5,
                // indices 2 to 8 appear, labelled 3 to 9.
                for (int k = CurrentPageIndex - 3; k <= (CurrentPageIndex + 3); k++)
                {
                    if (k == CurrentPageIndex)
                    {
                        NumPageCho = NumPageCho + "<b>" + ((CurrentPageIndex + 1)).ToString() + "</b> ";
                    }
                    else
                    {
                        NumPageCho = NumPageCho + "<a href='" + TempUrlStr + "?PageNo=" + k + "" + UrlStr + "'>[" + ((k + 1)).ToString() + "]</a> ";
                    }
                }
            }
            NextPageCho = NextPageCho + "<a href='" + TempUrlStr + "?PageNo=" + ((CurrentPageIndex + 10)).ToString() + "" + UrlStr + "'><img src='Images/down.gif' border='0' title='后10页'></a> ";
            NextPageCho = NextPageCho + "<a href='" + TempUrlStr + "?PageNo=" + ((PageCount - 1)).ToString() + "" + UrlStr + "'><img src='Images/last.gif' border='0' title='转到尾页'></a> ";
            // The three parts are joined in order: back buttons, page numbers, forward buttons.
            return (PrePageCho + NumPageCho + NextPageCho);
        }
    }
}
