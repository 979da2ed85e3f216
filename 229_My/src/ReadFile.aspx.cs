/*
 * Streams one stored file's bytes to the browser as a download or inline view. Page_Load reads CID
 * and Sequence from the query string, then picks a data source: a map record when MapId is given,
 * a mail attachment when BatchID is given, a catalog entry when CID is positive, and otherwise a
 * file-version record keyed only by Sequence. Each branch fills some of Subject, szSuffix, Content
 * and the DataTable DT. A shared tail then takes Suffix and Content from DT's first row when DT is
 * still set, chooses the Content-Disposition and writes headers and bytes. gRight separately maps
 * the current user's permissions on a CID to a level of 0, 1 or 2.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;

public class File_ReadFile : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    
    private object designerPlaceholderDeclaration;
    private const string sto_GB2312 = ".html";
    private const string sto_image = ".gif.jpg.jpeg.bmp";
    private const string sto_text = ".ini.txt.aspx";
    private const string sto_audio = "";
    private const string sto_video = ".mpg.mpeg.asf.avi";
    private const string sto_inline = ".doc.gif.jpg.jpeg.rtf.html.psp.wav.mp3.mpg.mpeg.asf.avi.asp.sep.gd.bmp";
    /// <summary>
    /// Suffixes that force a download. The check is a substring search, so a suffix such as ".pdf"
    /// matches, and so does any fragment of this text.
    /// </summary>
    private const string sto_attachment = ".doc.zip.xls.ini.txt.sql.rar.ppt.pdf.tiff.jpg.jpeg.wav.mp3.wma";
    private ClsPub clPub;
    public File_ReadFile()
    {
        // Handlers are wired here rather than by the page's AutoEventWireup.
        this.Load += new System.EventHandler(this.Page_Load);
        this.Init += new System.EventHandler(this.Page_Init);
        this.Unload += new System.EventHandler(this.Page_Unload);
        this.clPub = new ClsPub();
    }
    
    protected global::System.Web.Profile.DefaultProfile Profile {
        get {
            return ((global::System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    
    protected global::ASP.global_asax ApplicationInstance {
        get {
            return ((global::ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }
    
    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
    }
    
    private void Page_Init(object sender, System.EventArgs e)
    {
        //CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
        //不要修改它的内容
        InitializeComponent();
    }
    
    private void Page_Load(object sender, System.EventArgs e)
    {
        // Clears anything already buffered and turns on buffering, so the Content-Disposition and
        // Content-Length headers can still be set near the end.
        Response.Clear();
        Response.ClearHeaders();
        Response.ClearContent();
        Response.BufferOutput = true;
        string ContentDispo;
        DataTable DT;
        Int64 CID;
        byte[] Content;
        string Subject;
        string szSuffix;
        Int64 Sequence = 0;
        ClsPub Pub = new ClsPub();
        SqlConnection cnQuatatix = Pub.cnQuatatix;
        // Sequence comes either from its own parameter or from a "CID|Sequence" pair. For example,
        // CID=123|2 with no Sequence gives CID 123 and Sequence 2, while a plain CID=123 leaves
        // Sequence at 0.
        if (string.IsNullOrEmpty(Request.QueryString["Sequence"]))
        {
            if ((Request.QueryString["CID"].Split('|').Length > 1))
            {
                CID = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(Request.QueryString["CID"].Split('|')[0]);
                Sequence = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(Request.QueryString["CID"].Split('|')[1]);
            }
            else
            {
                CID = System.Convert.ToInt64(Request.QueryString["CID"]);
            }
        }
        else
        {
            CID = System.Convert.ToInt64(Request.QueryString["CID"]);
            Sequence = System.Convert.ToInt64(Request.QueryString["Sequence"]);
        }
        
        DT = null;
        Subject = "";
        szSuffix = "";
        Content = null;
        if (!string.IsNullOrEmpty(Request.QueryString["MapId"]))
        {
            // Only the name and suffix are set here. The bytes come from the shared tail, which
            // reads the Content column of this same row.
            GARRAVEX.Map.MapBase BC = new GARRAVEX.Map.MapBase();
            DT = BC.GetMap(Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Request.QueryString["MapId"]));
            if (DT.Rows.Count > 0)
            {
                object MapName;
                object Suffix;
                MapName = DT.Rows[0]["MapName"];
                Suffix = DT.Rows[0]["Suffix"];
                Subject = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(MapName), "", MapName));
                szSuffix = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Suffix), "", Suffix));
            }
        }
        else if (!string.IsNullOrEmpty(Request.QueryString["BatchID"]))
        {
            // Batch and Sequence are narrowed to short for the attachment lookup.
            ZaltaTro.ClTo_G.Cls_GetMail_Attach GAt = new ZaltaTro.ClTo_G.Cls_GetMail_Attach();
            GAt.CID = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(Request.QueryString["CID"]);
            GAt.Batch = (short)Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Request.QueryString["BatchID"]);
            GAt.Sequence = (short)Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Request.QueryString["Sequence"]);
            DT = GAt.GetMail_Attach(ref cnQuatatix);
            if ((DT != null))
            {
                object Subject_temp;
                object Suffix;
                Subject_temp = DT.Rows[0]["Subject"];
                Suffix = DT.Rows[0]["Suffix"];
                Subject = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Subject_temp), "", Subject_temp));
                szSuffix = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Suffix), "", Suffix));
            }
        }
        else if ((CID > 0))
        {
            Pub.Gca.CID = CID;
            DT = Pub.Gca.GetCatalog(ref cnQuatatix);

                GARRAVEX.System.GetQuatatix_Sys GS = new GARRAVEX.System.GetQuatatix_Sys();
                string szSW = null;
                szSW = GS.GetSysPara("FileSysSW");
                // The file-system path is used only when the FileSysSW parameter equals "on", in
                // any letter case, and the catalog row's Mode is 80 or less. Otherwise the content
                // is read from database tables.
                if ((szSW.ToLower() == "on") & (Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(DT.Rows[0]["Mode"]) <= 80))
                {
                    //用于读取文件系统中的文件内容
                    GARRAVEX.DbFun.DrFile dr = new GARRAVEX.DbFun.DrFile();
                    string FullName = null;
                    FullName = GS.GetSysPara("FileSysDir");
                    GARRAVEX.UserConn.UserConn drUserConn = new GARRAVEX.UserConn.UserConn();
                    //读取文件路径 start
                    ZaltaTro.ClTo_F.Cls_FilesDirInfo Files = new ZaltaTro.ClTo_F.Cls_FilesDirInfo();
                    Files.CID = CID;
                    Files.Sequence = (short)Sequence;
                    Files.Operation = "GetCIDSeq";
                    Files.OperationUid = drUserConn.UserUID;
                    Files.Password = drUserConn.UserPsw;
                    Files.DID = 0;
                    Files.FileDir = "";
                    DataTable dt = default(DataTable);
                    dt = Files.FilesDirInfo(ref cnQuatatix);
                    // With no path row there is nothing to open, so the response is ended with an
                    // error message before the file read.
                    if (dt.Rows.Count == 0)
                    {
                        Response.Write("错误:找不到该条目正文");
                        Response.End();
                    }
                    //读取文件路径 end

                    FileStream FS = new FileStream(Convert.ToString(dr.get_FileSysDir(drUserConn.SerSVName, drUserConn.SerDBName)) 
                                    + dt.Rows[0]["FileDir"], FileMode.Open, FileAccess.Read);
                    // The buffer is exactly FS.Length bytes, because (n - 1) + 1 is n.
                    Content = new byte[(FS.Length - 1) + 1];
                    FS.Read(Content, 0, (int)FS.Length);
                    FS.Close();

                    // DT is cleared so the shared tail does not overwrite the file bytes and
                    // suffix taken from disk.
                    DT = null;

                    GARRAVEX.Catalog.CatalogBase catalogBase = new GARRAVEX.Catalog.CatalogBase();
                    DataTable FileList = catalogBase.GetFile_List(CID);
                    // Sequence is used as a row position in the file list, so Sequence 0 takes the
                    // first row.
                    Subject = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(FileList.Rows[(int)Sequence]["Subject"]);
                    szSuffix = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(FileList.Rows[(int)Sequence]["Suffix"]);
                }
                else
                {
                    //2007-5-15以前正文内容从文件数据库中读取
                    ZaltaTro.ClTo_G.Cls_GetFileContent GFC = new ZaltaTro.ClTo_G.Cls_GetFileContent();
                    GFC.CID = CID;
                    GFC.ID = (int)Sequence;
                    // Sequence 0 reads the "Files" table and any other value reads "Files_Ext".
                    GFC.TableName = Convert.ToString(Microsoft.VisualBasic.Interaction.IIf(GFC.ID == 0, "Files", "Files_Ext"));
                    DT = GFC.GetFileContent(cnQuatatix);
                    // For the main file (ID 0), the subject and suffix are taken from a fresh
                    // catalog lookup rather than from the content row.
                    if (GFC.ID == 0)
                    {
                        Pub.Gca.CID = CID;
                        DataTable CatalogDT = Pub.Gca.GetCatalog(ref cnQuatatix);
                        if ((DT != null))
                        {
                            object Subject_temp;
                            object Suffix;
                            Subject_temp = CatalogDT.Rows[0]["Subject"];
                            Suffix = CatalogDT.Rows[0]["Suffix"];
                            Subject = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Subject_temp), "", Subject_temp));
                            szSuffix = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Suffix), "", Suffix));
                        }
                    }
                    else
                    {
                        if ((DT != null))
                        {
                            object Subject_temp;
                            object Suffix;
                            Subject_temp = DT.Rows[0]["Subject"];
                            Suffix = DT.Rows[0]["Suffix"];
                            Subject = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Subject_temp), "", Subject_temp));
                            szSuffix = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Microsoft.VisualBasic.Information.IsDBNull(Suffix), "", Suffix));
                        }
                    }
                }

        }
        else
        {
            // CID is 0 or negative here, and the lookup is made by Sequence with CID fixed to 0.
            ZaltaTro.ClTo_G.Cls_GetFileVers GFV = new ZaltaTro.ClTo_G.Cls_GetFileVers();
            GFV.CID = 0;
            GFV.ID = (int)Sequence;
            DT = GFV.GetFileVers(ref cnQuatatix);
        }
        // All database reads are done by this point, so the shared connection is closed before any
        // output is written.
        if (cnQuatatix != null)
            cnQuatatix.Close();

        if ((DT != null))
        {
            if (DT.Rows.Count > 0)
            {
                
                // Only CID -1 takes its subject from this row. The other branches set Subject
                // earlier, and a CID of 0 leaves it empty.
                if ((CID == -1))
                {
                    Subject = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(DT.Rows[0]["Subject"]);
                }
                object Content_temp;
                // Whenever DT has rows, the suffix from the table that holds the content replaces
                // any suffix set earlier.
                szSuffix = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(DT.Rows[0]["Suffix"]);
                Content_temp = DT.Rows[0]["Content"];
                if (!Microsoft.VisualBasic.Information.IsDBNull(Content_temp))
                {
                    Content = (byte[])DT.Rows[0]["Content"];
                }
                DT.Dispose();
            }
        }
        // ASP.NET query-string keys are matched without regard to case, so "inline" also matches.
        // bool.Parse accepts only true or false in any case and throws on other text.
        string InLine = Request.QueryString["InLIne"];
        bool blInline = false;
        if (!string.IsNullOrEmpty(InLine))
        {
            blInline = bool.Parse(InLine);
        }
        ContentDispo = "attachment;filename=";
        // The order of checks is an explicit inline request first, then the download suffix list,
        // then a size limit. For example, an .html file of 600000 bytes exceeds 512000 and becomes
        // an attachment, while a 100000-byte one opens inline.
        if (blInline)
        {
            ContentDispo = "inline;filename=";
        }
        else if (sto_attachment.IndexOf(szSuffix.ToLower()) > -1)
        {
            ContentDispo = "attachment;filename=";
        }
        else
        {
            ContentDispo = "inline;filename=";
            if ((Content != null))
            {
                if (Content.Length > 512000)
                {
                    ContentDispo = "attachment;filename=";
                }
            }
        }
        // The header value is built from the disposition, the subject and the suffix. If the
        // suffix is stored as ".pdf", a subject of "Report" gives
        // "attachment;filename=Report.pdf".
        Subject = ContentDispo + Subject + szSuffix;

        Response.Clear();
        // The GB2312 header encoding governs how non-ASCII characters in the file name are sent in
        // the Content-Disposition header.
        Response.Charset = "GB2312";
        Response.HeaderEncoding = Encoding.GetEncoding("gb2312");
        Response.AppendHeader("Content-Disposition", Subject);
        // With no content, a single zero byte is sent with Content-Length 1, so the response still
        // has a body.
        if ((Content == null | Microsoft.VisualBasic.Information.IsDBNull(Content)))
        {
            byte[] SendChar = new byte[] { 0 };
            Response.AppendHeader("Content-Length", Convert.ToString(SendChar.Length));
            Response.OutputStream.Write(SendChar, 0, SendChar.Length);
        }
        else
        {
            try
            {
                Response.AppendHeader("Content-Length", Convert.ToString(Content.Length));
                Response.OutputStream.Write(Content, 0, Content.Length);
            }
            catch (Exception ex)
            {
                // A write failure is not rethrown. Its message is written into the response
                // instead.
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                Response.Write(ex.Message);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }
        Response.Flush();
    }
    /// <summary>
    /// Returns 0 when the user cannot read the file. It returns 2 when the user can write, and for
    /// read-only users it returns 1 only if the gHtmlRight parameter is 1, otherwise 2. For
    /// example, a read-only user with gHtmlRight set to 1 gets 1, and with 0 gets 2.
    /// </summary>
    public byte gRight(long cid)
    {
        ZaltaTro.ClTo_G.Cls_GetRight GR;
        ZaltaTro.ClTo_G.Cls_GetSysPara GS;
        SqlConnection cnQuatatix;
        byte bRight = 0, bReadAndWrite = 0;
        GARRAVEX.UserConn.UserConn drUserConn = new GARRAVEX.UserConn.UserConn();
        // gRight opens its own connection instead of the page's shared one and closes it before
        // returning.
        cnQuatatix = drUserConn.GetSqlDBconn();
        GR = new ZaltaTro.ClTo_G.Cls_GetRight();
        GS = new ZaltaTro.ClTo_G.Cls_GetSysPara();
        GS.SysPara = "gHtmlRight";
        // "0" is the fallback passed to TrimNullEmpty. byte.Parse throws if the result is not a
        // number from 0 to 255.
        bReadAndWrite = byte.Parse(System.Convert.ToString(clPub.TrimNullEmpty(GS.GetSysPara(ref cnQuatatix), "0")));
        bRight = 0;
        // The long cid is narrowed to int for the permission lookup.
        GR.ID = (int)cid;
        GR.GetRight(ref cnQuatatix);
        if (GR.CanReadFile)
        {
            if (GR.CanWrite)
            {
                bRight = 2;
            }
            else if (bReadAndWrite == 1)
            {
                bRight = 1;
            }
            else
            {
                bRight = 2;
            }
        }
        cnQuatatix.Close();
        return bRight;
    }
    private void Page_Unload(object sender, System.EventArgs e)
    {
    }
}
