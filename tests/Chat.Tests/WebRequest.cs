using System.IO;
using System.Web;
using System.Web.Hosting;
using System.Web.SessionState;

namespace Chat.Tests
{
    /// <summary>
    /// Puts a request with its own session in HttpContext.Current, as the site does for a page.
    /// </summary>
    internal static class WebRequest
    {
        public static HttpContext Begin(string page, string query)
        {
            HttpContext context = new HttpContext(new SimpleWorkerRequest("/app", Path.GetTempPath(), page, query, new StringWriter()));
            SessionStateUtility.AddHttpSessionStateToContext(context, new HttpSessionStateContainer("test",
                new SessionStateItemCollection(), new HttpStaticObjectsCollection(), 20, true,
                HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            HttpContext.Current = context;
            return context;
        }

        public static void End()
        {
            HttpContext.Current = null;
        }
    }
}
