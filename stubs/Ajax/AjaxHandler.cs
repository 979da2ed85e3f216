// Stand-in for the HTTP handler of the Ajax.NET library: registered in Web.config as
//   <add verb="*" path="ajax/*.ashx" type="Ajax.AjaxHandlerFactory, Ajax" />
// GET ajax/common.ashx gives the shared client script; GET ajax/{Type},{Assembly}.ashx gives the
// type's proxy object (one function per [AjaxMethod]); POST ajax/{Type},{Assembly}.ashx?_method=Name
// with a JSON array of arguments calls the method and answers {"value":...,"error":...}.
using System;
using System.Collections;
using System.Data;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.Web;
using System.Web.Caching;
using System.Web.Compilation;
using System.Web.Script.Serialization;
using System.Web.SessionState;

namespace Ajax
{
    public class AjaxHandlerFactory : IHttpHandlerFactory
    {
        public IHttpHandler GetHandler(HttpContext context, string requestType, string url, string pathTranslated)
        {
            string name = VirtualPathUtility.GetFileName(context.Request.FilePath);
            name = name.Substring(0, name.Length - ".ashx".Length);
            if (string.Equals(name, "common", StringComparison.OrdinalIgnoreCase)) return new AjaxHandler(null, null);
            Type type = FindType(name);
            if (type == null) throw new HttpException(404, "No Ajax type " + name);
            string method = context.Request.QueryString["_method"];
            if (method == null) return new AjaxHandler(type, null);
            MethodInfo[] methods = Methods(type, method);
            if (methods.Length == 0) throw new HttpException(404, "No Ajax method " + method);
            switch (Attr(methods[0]).RequireSessionState)
            {
                case HttpSessionStateRequirement.ReadWrite: return new AjaxSessionHandler(type, methods);
                case HttpSessionStateRequirement.Read: return new AjaxReadOnlySessionHandler(type, methods);
                default: return new AjaxHandler(type, methods);
            }
        }

        public void ReleaseHandler(IHttpHandler handler) { }

        static Type FindType(string name)
        {
            int comma = name.LastIndexOf(',');
            Type type = comma < 0 ? BuildManager.GetType(name, false, true)
                : Type.GetType(name.Substring(0, comma) + ", " + name.Substring(comma + 1), false, true);
            return type != null && AjaxMethods(type).Count > 0 ? type : null;
        }

        internal static AjaxMethodAttribute Attr(MethodInfo m)
        {
            return (AjaxMethodAttribute)Attribute.GetCustomAttribute(m, typeof(AjaxMethodAttribute));
        }

        internal static ArrayList AjaxMethods(Type type)
        {
            ArrayList list = new ArrayList();
            foreach (MethodInfo m in type.GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static))
                if (Attr(m) != null) list.Add(m);
            return list;
        }

        static MethodInfo[] Methods(Type type, string name)
        {
            ArrayList list = new ArrayList();
            foreach (MethodInfo m in AjaxMethods(type))
                if (m.Name == name) list.Add(m);
            return (MethodInfo[])list.ToArray(typeof(MethodInfo));
        }
    }

    public class AjaxSessionHandler : AjaxHandler, IRequiresSessionState
    {
        public AjaxSessionHandler(Type type, MethodInfo[] methods) : base(type, methods) { }
    }

    public class AjaxReadOnlySessionHandler : AjaxHandler, IReadOnlySessionState
    {
        public AjaxReadOnlySessionHandler(Type type, MethodInfo[] methods) : base(type, methods) { }
    }

    public class AjaxHandler : IHttpHandler
    {
        const string CoreScript = @"var ajax_core = {
  ns: function (name) {
    var o = window, parts = name.split('.');
    for (var i = 0; i < parts.length; i++) o = o[parts[i]] = o[parts[i]] || {};
    return o;
  },
  invoke: function (url, method, args) {
    var a = [], cb = null, ctx = null;
    for (var i = 0; i < args.length; i++) {
      if (typeof args[i] == 'function') { cb = args[i]; ctx = args[i + 1]; break; }
      a.push(args[i]);
    }
    var x = new XMLHttpRequest();
    x.open('POST', url + '?_method=' + encodeURIComponent(method), cb != null);
    x.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
    var done = function () {
      var r;
      try { r = eval('(' + x.responseText + ')'); }
      catch (e) { r = { value: null, error: { Message: x.status + ' ' + x.statusText, Type: 'HttpError' } }; }
      r.request = x; r.context = ctx;
      return r;
    };
    if (cb) {
      x.onreadystatechange = function () { if (x.readyState == 4) cb(done()); };
      x.send(JSON.stringify(a));
      return x;
    }
    x.send(JSON.stringify(a));
    return done();
  }
};
";
        readonly Type type;
        readonly MethodInfo[] methods;

        public AjaxHandler(Type type, MethodInfo[] methods)
        {
            this.type = type;
            this.methods = methods;
        }

        public bool IsReusable { get { return false; } }

        public void ProcessRequest(HttpContext context)
        {
            HttpResponse response = context.Response;
            response.ContentEncoding = Encoding.UTF8;
            if (methods == null)
            {
                response.ContentType = "application/x-javascript";
                response.Write(type == null ? CoreScript : Proxy());
                return;
            }
            response.ContentType = "text/plain";
            response.Cache.SetCacheability(HttpCacheability.NoCache);
            string body;
            using (var reader = new System.IO.StreamReader(context.Request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
            string key = "ajax:" + type.AssemblyQualifiedName + ":" + methods[0].Name + ":" + body;
            string answer = (string)HttpRuntime.Cache[key];
            if (answer == null)
            {
                answer = Call(body, out int cacheSeconds);
                if (cacheSeconds > 0)
                    HttpRuntime.Cache.Insert(key, answer, null, DateTime.Now.AddSeconds(cacheSeconds), Cache.NoSlidingExpiration);
            }
            response.Write(answer);
        }

        string Proxy()
        {
            var js = new StringBuilder();
            string url = Utility.ScriptUrl(type);
            js.Append("(function () {\n  var o = ajax_core.ns(").Append(Js(type.FullName)).Append("), url = ").Append(Js(url)).Append(";\n");
            var done = new Hashtable();
            foreach (MethodInfo m in AjaxHandlerFactory.AjaxMethods(type))
            {
                if (done.ContainsKey(m.Name)) continue;
                done[m.Name] = true;
                js.Append("  o.").Append(m.Name).Append(" = function () { return ajax_core.invoke(url, ")
                  .Append(Js(m.Name)).Append(", arguments); };\n");
            }
            return js.Append("})();\n").ToString();
        }

        string Call(string body, out int cacheSeconds)
        {
            cacheSeconds = 0;
            try
            {
                object parsed = new JavaScriptSerializer().DeserializeObject(body == "" ? "[]" : body);
                object[] args = parsed as object[] ?? new object[0];
                MethodInfo method = methods[0];
                foreach (MethodInfo m in methods)
                    if (m.GetParameters().Length == args.Length) { method = m; break; }
                ParameterInfo[] ps = method.GetParameters();
                object[] values = new object[ps.Length];
                for (int i = 0; i < ps.Length; i++)
                    values[i] = Convert(i < args.Length ? args[i] : null, ps[i].ParameterType);
                object target = method.IsStatic ? null : Activator.CreateInstance(type);
                object result = method.Invoke(target, values);
                cacheSeconds = AjaxHandlerFactory.Attr(method).CacheSeconds;
                var sb = new StringBuilder("{\"value\":");
                Write(sb, result);
                return sb.Append(",\"error\":null}").ToString();
            }
            catch (Exception e)
            {
                if (e is TargetInvocationException && e.InnerException != null) e = e.InnerException;
                return "{\"value\":null,\"error\":{\"Message\":" + Js(e.Message) + ",\"Type\":" + Js(e.GetType().FullName) + "}}";
            }
        }

        static object Convert(object arg, Type to)
        {
            if (to.IsByRef) to = to.GetElementType();
            if (arg == null) return to.IsValueType ? Activator.CreateInstance(to) : null;
            if (to.IsArray)
            {
                IList items = arg as IList ?? new object[] { arg };
                Array array = Array.CreateInstance(to.GetElementType(), items.Count);
                for (int i = 0; i < items.Count; i++) array.SetValue(Convert(items[i], to.GetElementType()), i);
                return array;
            }
            if (to == typeof(object) || to.IsInstanceOfType(arg)) return arg;
            if (to.IsEnum) return arg is string ? Enum.Parse(to, (string)arg, true) : Enum.ToObject(to, arg);
            if (arg is string && ((string)arg).Length == 0 && to.IsValueType) return Activator.CreateInstance(to);
            if (!(arg is IConvertible)) return null;
            return System.Convert.ChangeType(arg, to, CultureInfo.InvariantCulture);
        }

        static void Write(StringBuilder sb, object value)
        {
            if (value == null || value is DBNull) { sb.Append("null"); return; }
            if (value is string || value is char || value is Guid) { sb.Append(Js(value.ToString())); return; }
            if (value is bool) { sb.Append((bool)value ? "true" : "false"); return; }
            if (value is Enum) { sb.Append(System.Convert.ToInt64(value)); return; }
            if (value is DateTime)
            {
                DateTime d = (DateTime)value;
                sb.AppendFormat(CultureInfo.InvariantCulture, "new Date({0},{1},{2},{3},{4},{5},{6})",
                    d.Year, d.Month - 1, d.Day, d.Hour, d.Minute, d.Second, d.Millisecond);
                return;
            }
            if (value is IConvertible && value.GetType().IsPrimitive || value is decimal)
            {
                sb.Append(System.Convert.ToString(value, CultureInfo.InvariantCulture));
                return;
            }
            if (value is DataSet)
            {
                sb.Append("{\"Tables\":");
                Write(sb, ((DataSet)value).Tables);
                sb.Append('}');
                return;
            }
            if (value is DataTable) value = ((DataTable)value).DefaultView;
            if (value is DataView)
            {
                DataView view = (DataView)value;
                sb.Append("{\"Columns\":[");
                for (int i = 0; i < view.Table.Columns.Count; i++)
                    sb.Append(i == 0 ? "" : ",").Append(Js(view.Table.Columns[i].ColumnName));
                sb.Append("],\"Rows\":[");
                for (int r = 0; r < view.Count; r++)
                {
                    if (r > 0) sb.Append(',');
                    Write(sb, view[r].Row);
                }
                sb.Append("]}");
                return;
            }
            if (value is DataRow)
            {
                DataRow row = (DataRow)value;
                sb.Append('{');
                for (int i = 0; i < row.Table.Columns.Count; i++)
                {
                    if (i > 0) sb.Append(',');
                    sb.Append(Js(row.Table.Columns[i].ColumnName)).Append(':');
                    Write(sb, row[i]);
                }
                sb.Append('}');
                return;
            }
            if (value is IDictionary)
            {
                sb.Append('{');
                bool first = true;
                foreach (DictionaryEntry e in (IDictionary)value)
                {
                    if (!first) sb.Append(',');
                    first = false;
                    sb.Append(Js(e.Key.ToString())).Append(':');
                    Write(sb, e.Value);
                }
                sb.Append('}');
                return;
            }
            if (value is IEnumerable)
            {
                sb.Append('[');
                bool first = true;
                foreach (object item in (IEnumerable)value)
                {
                    if (!first) sb.Append(',');
                    first = false;
                    Write(sb, item);
                }
                sb.Append(']');
                return;
            }
            sb.Append(Js(value.ToString()));
        }

        static string Js(string s)
        {
            var sb = new StringBuilder("\"");
            foreach (char c in s)
            {
                if (c == '"' || c == '\\') sb.Append('\\').Append(c);
                else if (c < ' ' || c == '\u2028' || c == '\u2029' || c == '<') sb.AppendFormat("\\u{0:x4}", (int)c);
                else sb.Append(c);
            }
            return sb.Append('"').ToString();
        }
    }
}
