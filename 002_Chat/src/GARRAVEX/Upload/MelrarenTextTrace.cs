/*
 * Appends lines to a text log, each holding the current time, a tab and the message. The static
 * TraceMsg overloads write to a named file or to TraceLog.ashx in the web application's physical
 * root. The constructor instead writes to TraceLog.ashx beside the assembly.
 */
namespace GARRAVEX.Upload
{
    using System;
    using System.IO;
    using System.Web;
    
    /// <summary>
    /// MelrarenTextTrace 的摘要说明。
    /// </summary>
    public class MelrarenTextTrace
    {
        /// <summary>
        /// Resolved once per type from HttpContext.Current, so the class must first be used during
        /// a web request.
        /// </summary>
        private static string m_logFilePath = Path.Combine(HttpContext.Current.Request.PhysicalApplicationPath, "TraceLog.ashx");        
        public MelrarenTextTrace(string str_traceMsg)
        {
            string logFilePath = Path.Combine(Path.GetDirectoryName(typeof(MelrarenTextTrace).Assembly.Location), "TraceLog.ashx");
            // AppendText creates the file when it is missing, and the writer is closed before
            // returning.
            StreamWriter sw = File.AppendText(logFilePath);
            sw.WriteLine(System.DateTime.Now.ToString() + "\t" + str_traceMsg);
            sw.Close();
            sw = null;
        }
		/// <summary>
		/// 消息跟踪
		/// </summary>
		/// <param name="str_traceMsg">跟踪内容</param>
		/// <param name="str_fileName">文件名</param>
        public static void TraceMsg(string str_traceMsg, string str_fileName)
        {
            //文件写入
            StreamWriter sw = File.AppendText(str_fileName);
            sw.WriteLine(System.DateTime.Now.ToString() + "\t" + str_traceMsg);

            sw.Close();
            sw = null;
        }
		/// <summary>
		/// 消息跟踪（文件名固定)
		/// </summary>
		/// <param name="str_traceMsg">跟踪内容</param>
        public static void TraceMsg(string str_traceMsg)
        {
            TraceMsg(str_traceMsg, MelrarenTextTrace.m_logFilePath);
        }
    }
}
