using System.Collections.Specialized;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;

namespace Web.Tests
{
    /// <summary>
    /// A browser's requests to the running site (http://127.0.0.1:8080/3Hmisweb/, its virtual directory), with its cookies.
    /// Paths are the site's own ("/MisFrame/login.aspx"); one that already starts with the virtual directory is taken as it is.
    /// </summary>
    public class Site
    {
        public const string Dir = "/3Hmisweb";
        public const string Root = "http://127.0.0.1:8080" + Dir;
        readonly CookieContainer cookies = new CookieContainer();

        // A response that a test leaves undisposed keeps its connection; with the default two a host, the next request waits for ever.
        static Site() { ServicePointManager.DefaultConnectionLimit = 100; }

        public HttpWebResponse Get(string path) { return Send(path, null); }

        /// <summary>Posts the fields given, as a page's client script does.</summary>
        public HttpWebResponse Post(string path, NameValueCollection fields)
        {
            var body = new StringBuilder();
            foreach (string k in fields) Add(body, k, fields[k]);
            return Send(path, body.ToString());
        }

        /// <summary>Posts the page's form back as its button does: its hidden fields, the fields given and the button.</summary>
        public HttpWebResponse PostBack(string path, string page, string button, string value, NameValueCollection fields = null)
        {
            var body = new StringBuilder();
            foreach (Match m in Regex.Matches(page, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
                if (m.Groups[1].Value != button && (fields == null || fields[m.Groups[1].Value] == null))
                    Add(body, m.Groups[1].Value, HttpUtility.HtmlDecode(m.Groups[2].Value));
            if (fields != null) foreach (string k in fields) Add(body, k, fields[k]);
            Add(body, button, value);
            return Send(path, body.ToString());
        }

        /// <summary>
        /// Posts the page's form back as a form with a file box does (multipart/form-data): its hidden fields, the
        /// fields given and the file's bytes under fileField, named fileName.
        /// </summary>
        public HttpWebResponse PostFile(string path, string page, string fileField, string fileName, byte[] file, NameValueCollection fields = null)
        {
            string boundary = "----" + System.Guid.NewGuid().ToString("N");
            var body = new MemoryStream();
            System.Action<string, string> part = (head, text) => { byte[] b = Encoding.UTF8.GetBytes("--" + boundary + "\r\nContent-Disposition: form-data; " + head + "\r\n\r\n" + text); body.Write(b, 0, b.Length); };
            foreach (Match m in Regex.Matches(page, "<input type=\"hidden\" name=\"([^\"]+)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
                if (fields == null || fields[m.Groups[1].Value] == null) part("name=\"" + m.Groups[1].Value + "\"", HttpUtility.HtmlDecode(m.Groups[2].Value) + "\r\n");
            if (fields != null) foreach (string k in fields) part("name=\"" + k + "\"", fields[k] + "\r\n");
            part("name=\"" + fileField + "\"; filename=\"" + fileName + "\"\r\nContent-Type: application/octet-stream", "");
            body.Write(file, 0, file.Length);
            byte[] end = Encoding.UTF8.GetBytes("\r\n--" + boundary + "--\r\n");
            body.Write(end, 0, end.Length);
            return Send(path, body.ToArray(), "multipart/form-data; boundary=" + boundary);
        }

        /// <summary>Logs in as the seeded administrator (admin/admin); throws when the login page refuses.</summary>
        public void LoginAsAdmin()
        {
            string page = Login("admin", "admin");
            if (!page.Contains("parent.closeWin();")) throw new System.InvalidOperationException("the login failed: " + page);
        }

        /// <summary>
        /// Logs in as a browser does: /MisFrame/login.aspx sends it to the login page, whose check-code
        /// image shows the code; the form goes back with that code, read off the image (or the one given),
        /// and the login button's postback. Gives the page that answers (a script: its alert, or on to the main frame).
        /// </summary>
        public string Login(string user, string password, string checkCode = null)
        {
            string path = Follow("/MisFrame/login.aspx", Get("/MisFrame/login.aspx"));
            string page = Text(Get(path));
            string image = Regex.Match(page, "<img src=\"([^\"]*validate[^\"]*)\"").Groups[1].Value;
            string shown = ReadCode(Get(Follow(path, image)));
            var fields = new NameValueCollection
            {
                { "User_Name", user }, { "User_Psw", password }, { "__EVENTARGUMENT", "Click" },
                { "Numcode", checkCode ?? shown },
            };
            return Text(PostBack(path, page, "__EVENTTARGET", "Button1", fields));
        }

        /// <summary>
        /// The four digits a check-code image (289 validate.aspx) shows, read as a person would: it draws digit i at
        /// x = i*13 in bold 14pt Georgia on white, so each place takes the digit whose drawing there inks the same pixels.
        /// </summary>
        public static string ReadCode(HttpWebResponse image)
        {
            using (image) using (var shown = new Bitmap(image.GetResponseStream())) using (var font = new Font("Georgia", 14, FontStyle.Bold))
            {
                string code = "";
                for (int i = 0; i < 4; i++) code += Enumerable.Range(0, 10).OrderBy(d => Misses(shown, code + d, font)).First();
                return code;
            }
        }

        /// <summary>How many pixels of the code's last place are inked in one of the shown image and the code drawn the same way, not both.</summary>
        static int Misses(Bitmap shown, string code, Font font)
        {
            using (var drawn = new Bitmap(shown.Width, shown.Height)) using (Graphics g = Graphics.FromImage(drawn))
            {
                g.Clear(Color.White);
                for (int i = 0; i < code.Length; i++) g.DrawString(code.Substring(i, 1), font, Brushes.Black, new PointF(i * 13, 0));
                int misses = 0; // inked: darker than the GIF's near-white background (its palette's white is F8F8F8)
                for (int x = (code.Length - 1) * 13; x < code.Length * 13; x++)
                    for (int y = 0; y < shown.Height; y++)
                        if ((shown.GetPixel(x, y).GetBrightness() < 0.9f) != (drawn.GetPixel(x, y).GetBrightness() < 0.9f)) misses++;
                return misses;
            }
        }

        /// <summary>The path that a redirect (or a link) on the page at path leads to.</summary>
        public static string Follow(string path, HttpWebResponse redirect)
        {
            using (redirect) return Follow(path, redirect.Headers["Location"]);
        }

        static string Follow(string path, string link)
        {
            string to = new System.Uri(new System.Uri(Root + path), link).PathAndQuery;
            return to.StartsWith(Dir + "/") ? to.Substring(Dir.Length) : to;
        }

        static string Url(string path) { return (path.StartsWith(Dir + "/") ? Root.Substring(0, Root.Length - Dir.Length) : Root) + path; }

        /// <summary>The value of the site's cookie of that name, null when there is none.</summary>
        public string Cookie(string name) { return cookies.GetCookies(new System.Uri(Root))[name]?.Value; }

        /// <summary>Sets a cookie of the site, as an earlier visit would have left it.</summary>
        public void SetCookie(string name, string value) { cookies.Add(new System.Uri(Root), new Cookie(name, value, "/")); }

        static void Add(StringBuilder body, string name, string value)
        {
            if (body.Length > 0) body.Append('&');
            body.Append(HttpUtility.UrlEncode(name)).Append('=').Append(HttpUtility.UrlEncode(value));
        }

        /// <summary>Calls an Ajax method of a registered type (ajax/Type,Assembly.ashx) as a page's client script does, args its arguments as JSON.</summary>
        public string Ajax(string type, string method, string args)
        {
            var request = (HttpWebRequest)WebRequest.Create(Root + "/ajax/" + type + ".ashx?_method=" + method);
            request.Method = "POST";
            request.ContentType = "application/json; charset=utf-8";
            request.CookieContainer = cookies;
            byte[] body = Encoding.UTF8.GetBytes(args);
            using (Stream s = request.GetRequestStream()) s.Write(body, 0, body.Length);
            return Text((HttpWebResponse)request.GetResponse());
        }

        HttpWebResponse Send(string path, string form)
        {
            return Send(path, form == null ? null : Encoding.UTF8.GetBytes(form), "application/x-www-form-urlencoded");
        }

        HttpWebResponse Send(string path, byte[] data, string contentType)
        {
            HttpWebResponse response = Request(path, data, contentType);
            // Mono 6.8 now and then hands the thread abort of an ended response (Response.Redirect) to a later request
            // on the same thread, which then fails with "Unable to reset abort": as a browser's reload would, a GET
            // that answers 500 is asked once more (a page that fails for its own reasons fails again).
            if (data != null || response.StatusCode != HttpStatusCode.InternalServerError) return response;
            response.Close();
            return Request(path, null, contentType);
        }

        HttpWebResponse Request(string path, byte[] data, string contentType)
        {
            var request = (HttpWebRequest)WebRequest.Create(Url(path));
            request.CookieContainer = cookies;
            request.AllowAutoRedirect = false;
            request.Timeout = 120000;
            if (data != null)
            {
                request.Method = "POST";
                request.ContentType = contentType;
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
