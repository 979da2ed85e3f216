namespace GARRAVEX.Html
{
    using System;
    using System.Web;

    public class AllowCoustomPaging : GARRAVEX.UserConn.UserConn
    {
        public string SetAllowCustomPaging(int PageCount, int CurrentPageIndex, string UrlStr)
        {
            int index = HttpContext.Current.Request.RawUrl.IndexOf("?");
            if (index == -1)
            {
                index = HttpContext.Current.Request.RawUrl.Length;
            }
            string str = HttpUtility.HtmlAttributeEncode(HttpContext.Current.Request.RawUrl.Substring(0, index));
            string str2 = string.Empty;
            string str3 = string.Empty;
            string str4 = string.Empty;
            UrlStr = UrlStr + "&SV=" + base.SerSVName + "&DB=" + base.SerDBName;
            if (HttpContext.Current.Request.QueryString["CID"] != "")
            {
                UrlStr = UrlStr + "&CID=" + HttpUtility.UrlEncode(HttpContext.Current.Request.QueryString["CID"]);
            }
            else
            {
                UrlStr = UrlStr + "&CID=0";
            }
            str2 = str2 + "<a href='" + str + "?PageNo=0" + UrlStr + "'><img src='Images/first.gif' border='0' title='回到首页'></a> ";
            str2 = str2 + "<a href='" + str + "?PageNo=" + ((CurrentPageIndex - 10)).ToString() + "" + UrlStr + "'><img src='Images/up.gif' border='0' title='前10页'></a> ";
            if (CurrentPageIndex <= 3)
            {
                for (short i = 0; i <= 6; i = (short)(i + 1))
                {
                    if ((i <= (PageCount - 1)) && (i >= 0))
                    {
                        if (i == CurrentPageIndex)
                        {
                            str3 = str3 + "<b>" + ((CurrentPageIndex + 1)).ToString() + "</b> ";
                        }
                        else
                        {
                            str3 = str3 + "<a href='" + str + "?PageNo=" + i + "" + UrlStr + "'>[" + ((i + 1)).ToString() + "]</a> ";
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
                            str3 = str3 + "<b>" + ((CurrentPageIndex + 1)).ToString() + "</b> ";
                        }
                        else
                        {
                            str3 = str3 + "<a href='" + str + "?PageNo=" + ((PageCount - 7) + j) + "" + UrlStr + "'>[" + ((PageCount - 6) + j) + "]</a> ";
                        }
                    }
                }
            }
            else
            {
                for (int k = CurrentPageIndex - 3; k <= (CurrentPageIndex + 3); k++)
                {
                    if (k == CurrentPageIndex)
                    {
                        str3 = str3 + "<b>" + ((CurrentPageIndex + 1)).ToString() + "</b> ";
                    }
                    else
                    {
                        str3 = str3 + "<a href='" + str + "?PageNo=" + k + "" + UrlStr + "'>[" + ((k + 1)).ToString() + "]</a> ";
                    }
                }
            }
            str4 = str4 + "<a href='" + str + "?PageNo=" + ((CurrentPageIndex + 10)).ToString() + "" + UrlStr + "'><img src='Images/down.gif' border='0' title='后10页'></a> ";
            str4 = str4 + "<a href='" + str + "?PageNo=" + ((PageCount - 1)).ToString() + "" + UrlStr + "'><img src='Images/last.gif' border='0' title='转到尾页'></a> ";
            return (str2 + str3 + str4);
        }
    }
}
