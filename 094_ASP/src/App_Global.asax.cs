/*
 * Ties the web application's lifetime to SchedulerAgent, calling startTask when the application
 * starts and stopTask when it ends; the error and session handlers are empty.
 */
using System;
using System.Web;
using System.Web.SessionState;
using _mireMexSMS;

namespace ASP {
[System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()]
public class global_asax : System.Web.HttpApplication {

    
    private static bool __initialized;
    


    /// <summary>
    /// Runs once per application start, before requests are handled.
    /// </summary>
    private void Application_Start(System.Object sender, System.EventArgs e) {
		SchedulerAgent.startTask();
    }

    private void Application_End(System.Object sender, System.EventArgs e) {
		SchedulerAgent.stopTask();
    }

    private void Application_Error(System.Object sender, System.EventArgs e) {

    }

    private void Session_Start(System.Object sender, System.EventArgs e) {

    }

    private void Session_End(System.Object sender, System.EventArgs e) {

    }


    [System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public global_asax() {
        if ((global_asax.__initialized == false)) {
            global_asax.__initialized = true;
        }
    }
    /// <summary>
    /// The cast throws InvalidCastException if the configured profile is not a DefaultProfile.
    /// </summary>
    protected System.Web.Profile.DefaultProfile Profile {
        get {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
}
}
