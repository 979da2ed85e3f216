using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;

namespace Web.Tests
{
    /// <summary>A browser's requests to the running site (http://127.0.0.1:8080/), with its cookies.</summary>
    public class Site
    {
        public const string Root = "http://127.0.0.1:8080";
        readonly CookieContainer cookies = new CookieContainer();

        public HttpWebResponse Get(string path) { return Send(path, null); }

        /// <summary>Posts the page's form back as its button does: its hidden fields, the fields given and the button.</summary>
        public HttpWebResponse PostBack(string path, string page, string button, string value, NameValueCollection fields = null)
        {
            var body = new StringBuilder();
            foreach (Match m in Regex.Matches(page, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
                Add(body, m.Groups[1].Value, HttpUtility.HtmlDecode(m.Groups[2].Value));
            if (fields != null) foreach (string k in fields) Add(body, k, fields[k]);
            Add(body, button, value);
            return Send(path, body.ToString());
        }

        static void Add(StringBuilder body, string name, string value)
        {
            if (body.Length > 0) body.Append('&');
            body.Append(HttpUtility.UrlEncode(name)).Append('=').Append(HttpUtility.UrlEncode(value));
        }

        HttpWebResponse Send(string path, string form)
        {
            var request = (HttpWebRequest)WebRequest.Create(Root + path);
            request.CookieContainer = cookies;
            request.AllowAutoRedirect = false;
            request.Timeout = 120000;
            if (form != null)
            {
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                byte[] data = Encoding.UTF8.GetBytes(form);
                using (Stream s = request.GetRequestStream()) s.Write(data, 0, data.Length);
            }
            try { return (HttpWebResponse)request.GetResponse(); }
            catch (WebException e) when (e.Response != null) { return (HttpWebResponse)e.Response; }
        }

        public static string Text(HttpWebResponse response)
        {
            using (response)
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8)) return reader.ReadToEnd();
        }
    }
}
