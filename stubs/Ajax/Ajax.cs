// Stand-in for the Ajax.NET library (namespace Ajax): the members the pages call. A page calls
// Utility.RegisterTypeForAjax(typeof(Page)) in Page_Load; its methods marked [AjaxMethod] are then
// callable from its client script as ClassName.Method(args[, callback[, context]]), which returns
// (or hands the callback) an object whose .value is the method's result and .error its failure.
// The calls are served by AjaxHandlerFactory (AjaxHandler.cs), registered in Web.config at ajax/*.ashx.
using System;
using System.Web;
using System.Web.UI;

namespace Ajax
{
    /// <summary>What an Ajax method needs of the session.</summary>
    public enum HttpSessionStateRequirement { ReadWrite, Read, None }

    /// <summary>Marks a method that the page's client script may call.</summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class AjaxMethodAttribute : Attribute
    {
        public HttpSessionStateRequirement RequireSessionState = HttpSessionStateRequirement.None;
        /// <summary>Seconds that a result is kept for the same arguments; 0 keeps none.</summary>
        public int CacheSeconds;

        public AjaxMethodAttribute() { }
        public AjaxMethodAttribute(HttpSessionStateRequirement requireSessionState) { RequireSessionState = requireSessionState; }
        public AjaxMethodAttribute(int cacheSeconds) { CacheSeconds = cacheSeconds; }
        public AjaxMethodAttribute(int cacheSeconds, HttpSessionStateRequirement requireSessionState)
        {
            CacheSeconds = cacheSeconds;
            RequireSessionState = requireSessionState;
        }
    }

    public class Utility
    {
        /// <summary>Adds to the current page the client script of the type's Ajax methods.</summary>
        public static void RegisterTypeForAjax(Type type)
        {
            Page page = HttpContext.Current.Handler as Page;
            if (page == null) return;
            page.ClientScript.RegisterClientScriptInclude(typeof(Utility), "ajax_core", VirtualPathUtility.ToAbsolute("~/ajax/common.ashx"));
            page.ClientScript.RegisterClientScriptInclude(typeof(Utility), type.AssemblyQualifiedName, ScriptUrl(type));
        }

        internal static string ScriptUrl(Type type)
        {
            return VirtualPathUtility.ToAbsolute("~/ajax/" + type.FullName + "," + type.Assembly.GetName().Name + ".ashx");
        }
    }
}
