/*
 * Logs in to the site named by the SiteUrl app setting by posting a form, keeps the resulting
 * cookie header, then posts again with that cookie and shows the returned HTML. Page_Load reads a
 * cached cookie header from application state. Only when none is cached does it call Login, which
 * sets both the static cookieheader field and Application["cookieheader"]. getPage rebuilds its
 * cookies from that static field, so the cache read or Login must run before it. Both request
 * methods URL-encode the parameter text the same way, read the reply as UTF-8, and return
 * exception text instead of throwing.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Net;
using System.Text;
using System.IO;

namespace PdfTest
{
    /// <summary>
    /// Implementing IRequiresSessionState makes ASP.NET give this page read and write access to
    /// session state.
    /// </summary>
    public class getHttpInfo : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
    {
        protected System.Web.UI.HtmlControls.HtmlForm Form1;

        /// <summary>
        /// Typed accessors that cast the context's profile and application objects to their
        /// concrete types.
        /// </summary>
        protected System.Web.Profile.DefaultProfile Profile
        {
            get { return ((System.Web.Profile.DefaultProfile)(this.Context.Profile)); }
        }
        protected ASP.global_asax ApplicationInstance
        {
            get { return ((ASP.global_asax)(this.Context.ApplicationInstance)); }
        }

        //Cookie保持字符串  
        protected static string cookieheader;
        /// <summary>
        /// Runs on each request through the Load handler wired in InitializeComponent.
        /// </summary>
        private void Page_Load(object sender, System.EventArgs e)
        {
            // The cookie header is cached application-wide, so after one successful login later
            // requests reuse it without logging in again.
            if (System.Web.HttpContext.Current.Application["cookieheader"] != null)
            {
                cookieheader = (string)System.Web.HttpContext.Current.Application["cookieheader"];
            }
            else
            {
                // The returned HTML is discarded; the call is made only for its side effect of
                // filling cookieheader and the application cache. If the request throws,
                // cookieheader stays unset, and getPage then fails on it and returns exception
                // text.
                Login(System.Configuration.ConfigurationManager.AppSettings["SiteUrl"] + "MisFrame/login.aspx", "Action=&USERID=&Password=");  //毋须改动
            }
            // Posts empty Action and data fields to the login page, now sending the saved cookies.
            string pageHtml = getPage(System.Configuration.ConfigurationManager.AppSettings["SiteUrl"] + "MisFrame/login.aspx", "Action=&data=");//登录以后要获取的页面
            // FileMode.Create truncates any earlier save.htm in the temp folder, so the file holds
            // only the latest page.
            FileStream fs = new FileStream(Path.Combine(Path.GetTempPath(), "save.htm"), FileMode.Create); //保存成文件       
            StreamWriter sw = new StreamWriter(fs);
            sw.Write(pageHtml);
            sw.Close();
            fs.Close();
            // Writes the fetched HTML, or the exception text from a failed request, straight into
            // this page's output.
            Response.Write(pageHtml);        //显示到当前页
        }
		
        /// <summary>
        /// 使用指定的URL和参数字符串，进行POST请求
        /// </summary>
        /// <param name="url">URL</param>
        /// <param name="paramList">参数字符串,参数命名方式与URL查询字符串传参方式类似,不要以"&"开头，"name=value&name2=value2"形式</param>
        /// <returns>获取到的数据</returns>
        /// <remarks>paramList参数命名方式与URL查询字符串传参方式类似,不要以"&"开头，"name=value&name2=value2"形式</remarks>
        public static string Login(string url, string paramList)
        {
            // Declared outside the try so the finally block can close it even when reading fails.
            HttpWebResponse response = null;
            string htmlContent = "";
            try
            {
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(url);
                //构建一个Web请求 
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";  //post类型的特殊设置
                // With redirects off, GetResponse returns the first reply itself, and cookies set
                // on that reply stay in this container.
                request.AllowAutoRedirect = false; //默认为true,如果需要302Cookie将丢失,所以这里设为false 
                CookieContainer cookieContainer = new CookieContainer();  //获取Cookie
                request.CookieContainer = cookieContainer;  //附带Cookie容器

                StringBuilder builder = new StringBuilder();
                // Only the text between '?', '=' and '&' is encoded, and those separators are
                // copied as they are. For "USERID=a b&Password=x", "USERID", "a b" and "x" become
                // "USERID", "a+b" and "x", giving "USERID=a+b&Password=x".
                char[] reserved = { '?', '=', '&' };
                if (paramList != null)
                {
                    int i = 0, j;
                    while (i < paramList.Length)
                    {
                        j = paramList.IndexOfAny(reserved, i);
                        if (j == -1)
                        {
                            builder.Append(HttpUtility.UrlEncode(paramList.Substring(i, paramList.Length - i)));
                            break;
                        }
                        builder.Append(HttpUtility.UrlEncode(paramList.Substring(i, j - i)));
                        builder.Append(paramList.Substring(j, 1));
                        i = j + 1;
                    }

                    // ContentLength is taken from the byte array so that it matches exactly what
                    // is written to the request stream.
                    byte[] data = System.Text.Encoding.UTF8.GetBytes(builder.ToString());  //传入参数

                    request.ContentLength = data.Length;
                    Stream stream = request.GetRequestStream();
                    stream.Write(data, 0, data.Length);
                    stream.Close();
                }
                else
                {
                    // A null parameter string still sends a POST, with an empty body.
                    request.ContentLength = 0;
                }

                response = (HttpWebResponse)request.GetResponse();
                // Produces a "name=value; name2=value2" string of the container's cookies that
                // apply to this URL.
                cookieheader = request.CookieContainer.GetCookieHeader(new Uri(url));
                // Lock and UnLock keep concurrent requests from writing the application entry at
                // the same time.
                System.Web.HttpContext.Current.Application.Lock();  //把Cookie放到Application中
                System.Web.HttpContext.Current.Application["cookieheader"] = cookieheader;
                System.Web.HttpContext.Current.Application.UnLock();

                //获取内容
                System.IO.Stream Answer = response.GetResponseStream();
                System.Text.Encoding MyEncoding = System.Text.Encoding.GetEncoding("utf-8");
                StreamReader _Answer = new StreamReader(Answer, MyEncoding);
                // Reads up to 256 characters at a time and appends each chunk until Read returns 0
                // at the end of the stream.
                char[] cbuffer = new char[256];
                int byteRead = _Answer.Read(cbuffer, 0, 256);
                while (byteRead > 0)
                {
                    string _tempStr = new string(cbuffer, 0, byteRead);
                    htmlContent += _tempStr;
                    byteRead = _Answer.Read(cbuffer, 0, 256);
                }
            }
            catch (Exception ex)
            {
                // Failure text is returned in place of page content, so callers cannot tell the
                // two apart by type.
                htmlContent = ex.ToString();
            }
            finally
            {
                // The response is closed whether or not reading succeeded.
                if (response != null)
                {
                    response.Close();
                }
            }
            return htmlContent;
        }



        #region 获取页面内容


        /// <summary>
        /// 使用指定的URL和参数字符串，进行POST请求
        /// </summary>
        /// <param name="url">URL</param>
        /// <param name="paramList">参数字符串,参数命名方式与URL查询字符串传参方式类似,不要以"&"开头，"name=value&name2=value2"形式</param>
        /// <returns>获取到的数据</returns>
        /// <remarks>paramList参数命名方式与URL查询字符串传参方式类似,不要以"&"开头，"name=value&name2=value2"形式</remarks>
        public static string getPage(string url, string paramList)
        {
            HttpWebResponse response = null;
            string htmlContent = "";
            try
            {
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(url);
                //构建一个Web请求 
                request.Method = "POST";
                // Asks for the connection to stay open so later requests can reuse it.
                request.KeepAlive = true;
                request.ContentType = "application/x-www-form-urlencoded";     //post类型的特殊设置
                CookieContainer cookieContainer = new CookieContainer();  //获取Cookie 
                request.CookieContainer = cookieContainer;  //附带Cookie容器 
                // SetCookies expects comma-separated cookies, while the stored header uses "; ".
                // For example, "a=1; b=2" becomes "a=1,b=2". A null cookieheader throws here, and
                // the catch turns that into returned exception text.
                request.CookieContainer.SetCookies(new Uri(url), cookieheader.Replace("; ", ","));  //设置Cookie
               
                // Same segment-by-segment encoding as in Login.
                StringBuilder builder = new StringBuilder();
                char[] reserved = { '?', '=', '&' };
                if (paramList != null)
                {
                    int i = 0, j;
                    while (i < paramList.Length)
                    {
                        j = paramList.IndexOfAny(reserved, i);
                        if (j == -1)
                        {
                            builder.Append(HttpUtility.UrlEncode(paramList.Substring(i, paramList.Length - i)));
                            break;
                        }
                        builder.Append(HttpUtility.UrlEncode(paramList.Substring(i, j - i)));
                        builder.Append(paramList.Substring(j, 1));
                        i = j + 1;
                    }

                    byte[] data = System.Text.Encoding.UTF8.GetBytes(builder.ToString());  //传入参数
                    request.ContentLength = data.Length;
                    Stream stream = request.GetRequestStream();
                    stream.Write(data, 0, data.Length);
                    stream.Close();
                }
                else
                {
                    request.ContentLength = 0;
                }

                // Unlike Login, no cookies are read back from this response.
                response = (HttpWebResponse)request.GetResponse();

                //返回的页面
                System.IO.Stream Answer = response.GetResponseStream();
                System.Text.Encoding MyEncoding = System.Text.Encoding.GetEncoding("utf-8");
                StreamReader _Answer = new StreamReader(Answer, MyEncoding);
                char[] cbuffer = new char[256];
                int byteRead = _Answer.Read(cbuffer, 0, 256);
                while (byteRead > 0)
                {
                    string _tempStr = new string(cbuffer, 0, byteRead);
                    htmlContent += _tempStr;
                    byteRead = _Answer.Read(cbuffer, 0, 256);
                }
            }
            catch (Exception ex)
            {
                // As in Login, the exception text becomes the returned content.
                htmlContent = ex.ToString();
            }
            finally
            {
                if (response != null)
                {
                    response.Close();
                }
            }
            return htmlContent;
        }

        #endregion

        #region Web Form Designer generated code
        /// <summary>
        /// Attaches Page_Load to the Load event before the base class raises Init; without this
        /// call Page_Load never runs.
        /// </summary>
        override protected void OnInit(EventArgs e)
        {
            //
            // CODEGEN: This call is required by the ASP.NET Web Form Designer.
            //
            InitializeComponent();
            // The base call must still run so ASP.NET raises the page's Init event.
            base.OnInit(e);
        }
		
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {    
            this.Load += new System.EventHandler(this.Page_Load);

        }
        #endregion

    }
}
