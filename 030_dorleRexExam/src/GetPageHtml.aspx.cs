/*
 * Fetches the page at the address typed into UrlText and shows its source, or its text with tags
 * stripped, in ContentHtml. Each of the three button handlers passes the address through ToWebUri.
 * ToWebUri accepts only http and https, and rejects hosts that resolve to loopback, link-local or
 * private addresses unless the address starts with the configured SiteUrl. The WebClient-region
 * handler first requests the site's MisFrame/manage.aspx to collect cookies in a CookieContainer,
 * then reuses that container for the second request. The other two handlers send no cookies.
 * Redirects are not followed, so the content shown is always that of the checked address itself.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Net;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace dorleRex.Exam
{
    public class GetPageHtml : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
    {
        protected System.Web.UI.WebControls.TextBox UrlText;
        protected System.Web.UI.WebControls.Button WebClientButton;
        protected System.Web.UI.WebControls.Button WebRequestButton;
        protected System.Web.UI.WebControls.Button GetText;
        protected System.Web.UI.WebControls.TextBox ContentHtml;
        protected System.Web.UI.HtmlControls.HtmlForm aspNetBuffer;
        /// <summary>
        /// cc and cookies are filled only by WebClientButton_Click1. ASP.NET builds a new page
        /// object for each request, so both start null on every postback.
        /// </summary>
        CookieContainer cc;
        public CookieCollection cookies;
        protected new System.Web.Profile.DefaultProfile Profile
        {
            get { return ((System.Web.Profile.DefaultProfile)(this.Context.Profile)); }
        }
        protected new ASP.global_asax ApplicationInstance
        {
            get { return ((ASP.global_asax)(this.Context.ApplicationInstance)); }
        }
        private void Page_Load(object sender, System.EventArgs e)
        {
            // 在此处放置用户代码以初始化页面
            if (!Page.IsPostBack)
            {
                // Written only on the first GET, not when a button posts back.
                Response.Write(ClsPub.RoleUsr);
            }
        }
        #region Web 窗体设计器生成的代码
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

        #region 运用WebClient类抓取
        protected void WebClientButton_Click1(Object sender, EventArgs e)
        {
            // A fresh container for each click, so cookies from an earlier click are never reused.
            cc = new CookieContainer();
            #region 登录网站后进行cookie存储(登录成功将验证通过的COOKIE加入到了URLNow中)
            string UrlNow = UrlText.Text;
            // If SiteUrl is unset, this is only the relative path, and WebRequest.Create below
            // throws.
            string entryUrl = System.Configuration.ConfigurationManager.AppSettings["SiteUrl"] + "MisFrame/manage.aspx";
            // 提交的地址1
            Response.Write(entryUrl);
            HttpWebRequest webrequest = (HttpWebRequest)WebRequest.Create(entryUrl);
            //设置保存cookie
            webrequest.CookieContainer = cc;
            //请求响应
            HttpWebResponse webResponse = (HttpWebResponse)webrequest.GetResponse();
            //获取响应流
            Stream StreamRes = webResponse.GetResponseStream();
            //响应编码
            Encoding EncodingRes = Encoding.GetEncoding("GB2312");
            StreamReader sReader = new StreamReader(StreamRes, EncodingRes);
            //读取响应
            string webpagecontent = sReader.ReadToEnd();
            webResponse.Close(); // its connection back to the pool: left open, the next click waited for it
            // 保存Cookie
            cookies = cc.GetCookies(new Uri(entryUrl));
            #endregion
            HttpWebRequest webrequest1 = WebRequest.Create(ToWebUri(UrlNow)) as HttpWebRequest;
            webrequest1.AllowAutoRedirect = false; // a redirect's target is not checked by ToWebUri
            //将保存的Cookie访问你要提交的的URLNow
            webrequest1.CookieContainer = cc;
            // 可能会出现参数无效
            webrequest1.CookieContainer.Add(new Uri(UrlNow), cookies);
            HttpWebResponse WebResponse = webrequest1.GetResponse() as HttpWebResponse;
            Stream StreamResNow = WebResponse.GetResponseStream();
            StreamReader FsReader = new StreamReader(StreamResNow, Encoding.GetEncoding("GB2312"));
            // Decoded as GB2312 whatever charset the fetched page declares.
            ContentHtml.Text = FsReader.ReadToEnd();
            StreamResNow.Close();
            FsReader.Close();
        }
        #endregion

        #region 运用WebRequest类抓取
        protected void WebRequestButton_Click1(object sender, EventArgs e)
        {
            string UrlNow = UrlText.Text;
            WebRequest webrequest = WebRequest.Create(ToWebUri(UrlNow));
            ((HttpWebRequest)webrequest).AllowAutoRedirect = false; // a redirect's target is not checked by ToWebUri
            WebResponse webresponse = webrequest.GetResponse();
            Stream stream = webresponse.GetResponseStream();
            // Decoded with the server's default code page, unlike the fixed GB2312 used by the
            // cookie handler.
            StreamReader reader = new StreamReader(stream, Encoding.Default);
            ContentHtml.Text = reader.ReadToEnd();
            stream.Close();
            reader.Close();
        }
        #endregion

        #region 运用WebRequest类抓取（去除提取source text中的标记）
        protected void GetText_Click1(object sender, EventArgs e)
        {
            //---获取页面源码
            string UrlNow = UrlText.Text;//此处获得目标url
            WebRequest webrequest = WebRequest.Create(ToWebUri(UrlNow));//创建此url的webRquest对象
            ((HttpWebRequest)webrequest).AllowAutoRedirect = false; // a redirect's target is not checked by ToWebUri
            WebResponse webresponse = webrequest.GetResponse();
            Stream stream = webresponse.GetResponseStream();
            StreamReader reader = new StreamReader(stream, Encoding.Default);
            ContentHtml.Text = reader.ReadToEnd();
            stream.Close();
            reader.Close();
            //---到此，获取了url中的所有内容存储在ContentHtml.text中，即目标url的源码。

            //正则表达式去除无关的html标记
            //使用正则表达式中的 <[^>]*>即表明去除已“<”开始，“>”结束的标记，并以空字符替代。
            ContentHtml.Text = Regex.Replace(ContentHtml.Text, "<[^>]*>", "");//去除标记
            //正则表达式去除多余的空格。
            ContentHtml.Text = Regex.Replace(ContentHtml.Text, @"\s+", " ");//去除空格
        }
        #endregion

        public GetPageHtml()
        {
        }

        private static Uri ToWebUri(string url)
        {
            // Throws UriFormatException for empty or relative input, so the handler fails before
            // any request is sent.
            Uri uri = new Uri(url);
            if (uri.Scheme != Uri.UriSchemeHttp && uri.Scheme != Uri.UriSchemeHttps)
            {
                throw new ArgumentException("Only http and https addresses are supported.", "url");
            }
            // This site's own pages (the setting SiteUrl) aside, no address of this machine or its private network
            string site = System.Configuration.ConfigurationManager.AppSettings["SiteUrl"];
            // Addresses under SiteUrl skip the DNS check entirely. The test is a case-insensitive
            // prefix match on the full absolute URI.
            if (!string.IsNullOrEmpty(site) && uri.AbsoluteUri.StartsWith(site, StringComparison.OrdinalIgnoreCase)) return uri;
            // Every resolved address is checked, so a single private address among several public
            // ones rejects the URL. An IP literal resolves to itself.
            foreach (IPAddress address in Dns.GetHostAddresses(uri.DnsSafeHost))
            {
                IPAddress ip = address.IsIPv4MappedToIPv6 ? address.MapToIPv4() : address;
                byte[] b = ip.GetAddressBytes();
                // The 172 test masks the second byte: 172.20 gives 20 & 0xF0 = 16 and is rejected,
                // while 172.32 gives 32 and passes, so 172.16 through 172.31 are covered. Masking
                // the first IPv6 byte with 0xFE matches both fc and fd.
                if (IPAddress.IsLoopback(ip) || ip.IsIPv6LinkLocal || ip.IsIPv6SiteLocal || ip.Equals(IPAddress.IPv6Any) || (b.Length == 16 && (b[0] & 0xFE) == 0xFC)
                    || (b.Length == 4 && (b[0] == 0 || b[0] == 10 || (b[0] == 172 && (b[1] & 0xF0) == 16) || (b[0] == 192 && b[1] == 168) || (b[0] == 169 && b[1] == 254))))
                {
                    throw new ArgumentException("Only public addresses are supported.", "url");
                }
            }
            return uri;
        }
    }
}
