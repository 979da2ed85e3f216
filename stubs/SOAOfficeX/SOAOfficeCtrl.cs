// Stand-in for the server side of the SOAOffice document control (namespace SOAOfficeX), the members that
// 220's soacsharp/WordReadOnly.aspx and 267's soacsharp/ExcelEdit.aspx call. The real control is a browser
// ActiveX that the server side sets up; here WebOpen hands its settings to the page as the hidden field
// "SOAOfficeCtrl" (a query string: WebOpen, WorkMode, User, Type, SaveDocURL, Server, ServerPort, Titlebar,
// Menubar, Toolbars), which the page's own script reads. No browser here has the control.
using System.Web;

namespace SOAOfficeX
{
    /// <summary>How the control opens the document: read-only (Word, Excel, PowerPoint) or for editing and saving back.</summary>
    public enum soaWorkMode
    {
        soaRead,
        soaExcelRead,
        soaPPTRead,
        WebSaveAsWord,
        WebSaveAsExcel,
        WebSaveAsPPT
    }

    public class SOAOfficeCtrl
    {
        public string Server = "";
        public string ServerPort = "";
        public string SaveDocURL = "";
        public bool Titlebar = true;
        public bool Menubar = true;
        public bool Toolbars = true;

        /// <summary>The document at Url opened in WorkMode for User as a TypeLib document ("Word.Document" ...).</summary>
        public void WebOpen(string Url, soaWorkMode WorkMode, string User, string TypeLib)
        {
            string settings = "WebOpen=" + HttpUtility.UrlEncode(Url) + "&WorkMode=" + WorkMode + "&User=" + HttpUtility.UrlEncode(User ?? "") +
                "&Type=" + TypeLib + "&SaveDocURL=" + HttpUtility.UrlEncode(SaveDocURL) + "&Server=" + HttpUtility.UrlEncode(Server) +
                "&ServerPort=" + ServerPort + "&Titlebar=" + Titlebar + "&Menubar=" + Menubar + "&Toolbars=" + Toolbars;
            ((System.Web.UI.Page)HttpContext.Current.Handler).ClientScript.RegisterHiddenField("SOAOfficeCtrl", settings);
        }
    }
}
