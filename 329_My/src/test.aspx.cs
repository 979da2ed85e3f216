/*
 * Gives the page lazily created shared objects and the current request and response, then runs a
 * page that builds a database connection on its first load. Each ThreadSafeObjectProvider creates
 * its object on first use and keeps it in a ContextValue, so later reads in the same context get
 * the same object. Request and Response read HttpContext.Current and yield null when there is no
 * current request. The page hooks Page_Load in its constructor. On the first load, Page_Load reads
 * the connection string and hands a new SqlConnection to a ClsPub object.
 */
namespace My {
    /// <summary>
    ///the class for accessing the server computer's properties and methods.
    ///</summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0"), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.ServerComputer {
        [global::System.Diagnostics.DebuggerHiddenAttribute(), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer() {
        }
    }
    /// <summary>
    ///The module for accessing the project and application properties.
    ///</summary>
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute(), global::Microsoft.VisualBasic.HideModuleNameAttribute(), global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    internal sealed class MyProject {
        /// <summary>
        /// Static readonly, so each provider is built once for the class, and every property below
        /// reads through it.
        /// </summary>
        private readonly static MyProject.ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new MyProject.ThreadSafeObjectProvider<MyComputer>();
        private readonly static MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.WebUser> m_UserObjectProvider = new MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.WebUser>();
        private readonly static MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.Logging.AspLog> m_LogObjectProvider = new MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.Logging.AspLog>();
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Computer")]
        internal static MyComputer Computer {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                // On the first read in a context, GetInstance builds a MyComputer with its
                // parameterless constructor.
                return MyProject.m_ComputerObjectProvider.GetInstance;
            }
        }
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.User")]
        internal static global::Microsoft.VisualBasic.ApplicationServices.WebUser User {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                return MyProject.m_UserObjectProvider.GetInstance;
            }
        }
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Request")]
        internal static global::System.Web.HttpRequest Request {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                // HttpContext.Current is null outside a request, for example on a background
                // thread, so this gives null rather than throwing.
                object _x = global::System.Web.HttpContext.Current;
                return _x != null ? ((global::System.Web.HttpContext)_x).Request : default(global::System.Web.HttpRequest);
            }
        }
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Response")]
        internal static global::System.Web.HttpResponse Response {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                // Works like Request, so code running outside a request must check the result for
                // null.
                object _x = global::System.Web.HttpContext.Current;
                return _x != null ? ((global::System.Web.HttpContext)_x).Response : default(global::System.Web.HttpResponse);
            }
        }
        /// <summary>
        ///To define log to your ASP.
        ///</summary>
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Application.Log")]
        internal static global::Microsoft.VisualBasic.Logging.AspLog Log {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                return MyProject.m_LogObjectProvider.GetInstance;
            }
        }
        [global::System.Runtime.InteropServices.ComVisible(false), global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
        internal sealed class ThreadSafeObjectProvider<T> where T: new() {
            readonly global::Microsoft.VisualBasic.MyServices.Internal.ContextValue<T> m_Context;
            /// <summary>
            /// Reads the stored value, and if it is null, creates one with
            /// Activator.CreateInstance&lt;T&gt; (allowed by the new() constraint) and stores it.
            /// Later reads in the same context get that same object.
            /// </summary>
            internal T GetInstance {
                [global::System.Diagnostics.DebuggerHiddenAttribute()]
                get {
                    var value = this.m_Context.Value;
                    // The cast to object lets T stay unconstrained; for a value-type T the boxed
                    // value is never null, so its default is returned without creating anything.
                    if ((object)value == null) {
                        value = global::System.Activator.CreateInstance<T>();
                        this.m_Context.Value = value;
                    }
                    return value;
                }
            }
            [global::System.Diagnostics.DebuggerHiddenAttribute(), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
            public ThreadSafeObjectProvider() {
                // The ContextValue is made once per provider here; the field is readonly, so it is
                // never replaced.
                this.m_Context = new global::Microsoft.VisualBasic.MyServices.Internal.ContextValue<T>();
            }
        }
    }
}
/// <summary>
/// Implementing IRequiresSessionState gives this page read-write access to session state.
/// </summary>
public class Control_HtmlEditor_test : global::System.Web.UI.Page, global::System.Web.SessionState.IRequiresSessionState {
    public Control_HtmlEditor_test() {
        // This subscription is what makes Page_Load run on each Load event.
        this.Load += new global::System.EventHandler(this.Page_Load);
    }
    protected global::System.Web.Profile.DefaultProfile Profile {
        get {
            // The cast throws InvalidCastException if the context's profile is not a
            // DefaultProfile.
            return ((global::System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    protected ASP.global_asax ApplicationInstance {
        get {
            return ((ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }
    protected void Page_Load(object sender, System.EventArgs e) {
        if (!this.Page.IsPostBack) {
            // The indexer returns null for an unknown name, so a missing "ConnectionString" entry
            // makes this line throw NullReferenceException.
            string connectionString = System.Configuration.ConfigurationManager.ConnectionStrings["ConnectionString"].ConnectionString;
            // The using block disposes the connection when the block ends, so the assignment to
            // obj.cnQuatatix below is only usable inside this block. The connection is never opened
            // here, only constructed.
            using (System.Data.SqlClient.SqlConnection con = new System.Data.SqlClient.SqlConnection(connectionString)) {
		        // obj is local to the block, so nothing outside Page_Load can reach it or
		        // cnQuatatix afterwards.
		        ClsPub obj = new ClsPub();
		        obj.cnQuatatix = con;
            }
        }
    }
}
