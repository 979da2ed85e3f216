<%@ Application Inherits="ASP.global_asax" ClassName="Global" Language="C#" %>
<script runat="server">
    // Mono 6.8 now and then loses the thread abort of Response.End (Response.Redirect) before the page resets it, and
    // would answer the ended request with that error (ThreadStateException from ResetAbort): it goes out as the page ended it.
    void Application_Error(object sender, EventArgs e)
    {
        var lost = Server.GetLastError() as System.Threading.ThreadStateException;
        if (lost != null && lost.TargetSite != null && lost.TargetSite.Name == "ResetAbort") Server.ClearError();
    }
</script>
