/// <summary>
/// Streams one stored file as an attachment download and supports HTTP byte ranges. Page_Load
/// clears the response and captures the site's server and database names before calling
/// ResponseFile, because both ResponseFile and GetCont open their connections with those names.
/// ResponseFile reads the file's name and size from the list for the CID query value. It then works
/// out the byte span from any Range header, writes the headers, and writes the content in
/// 10240-byte chunks fetched through GetCont.
/// </summary>
public class Web_Download : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    public Web_Download()
    {
        this.Load += new System.EventHandler(Page_Load);
    }

    protected new System.Web.HttpApplication ApplicationInstance
    {
        get
        {
            return this.Context.ApplicationInstance;
        }
    }

    protected new System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }

    protected virtual System.Web.UI.HtmlControls.HtmlForm form1
    {
        get
        {
            return this._form1;
        }

        [System.Diagnostics.DebuggerNonUserCode(), System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            this._form1 = value;
        }
    }

    [System.Runtime.CompilerServices.AccessedThroughProperty("form1")]
    private System.Web.UI.HtmlControls.HtmlForm _form1;

    private string _svName;

    private string _dbName;

    public void GetSvDb()
    {
        //服务器名、数据库: the site's own (SysInitVal.ini), whose guest and role login the page uses; never ones the query names
        _svName = (ASClass.DbConn.SvName);
        _dbName = (ASClass.DbConn.DbName);
    }


    protected void Page_Load(object sender, System.EventArgs e)
    {
        Page.Response.Clear();
        GetSvDb();
        bool flag = ResponseFile(Page.Request, Page.Response, 1024000L);
        if (!flag) Response.Write("下载文件出错！");
        Page.Response.End();
    }

    public bool ResponseFile(System.Web.HttpRequest _Request, System.Web.HttpResponse _Response, long _speed)
    {
        long Cid = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(Request.QueryString["CID"]);
        int intID = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Request.QueryString["Sequence"]);
        ZaltaTro.ClTo_G.Cls_GetFileList oGFileList = new ZaltaTro.ClTo_G.Cls_GetFileList();
        System.Data.SqlClient.SqlConnection cn = ASClass.DbConn.GetConn(_svName, _dbName);
        oGFileList.CID = Cid;
        oGFileList.OperationUid = ASClass.DbConn.UserID;
        oGFileList.Password = ASClass.DbConn.UserPsw;
        System.Data.DataTable dt;
        try
        {
            dt = oGFileList.GetFileList(ref cn);
        }
        finally
        {
            cn.Close();
        }

        // The row whose Sequence matches the query value supplies the size and the download name
        // (Subject followed by Suffix). An unmatched value leaves dr empty, and indexing it
        // throws.
        System.Data.DataRow[] dr = dt.Select("Sequence=" + intID.ToString());
        long Size = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(dr[0]["size"]);
        string FileName = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.CompilerServices.Operators.ConcatenateObject(dr[0]["Subject"], dr[0]["Suffix"]));

        // dataToRead holds the first byte to send, not a count. With no Range header the whole
        // file is sent, from byte 0 to Size-1.
        long dataToRead = 0;
        long endPos = checked(Size - 1);
        int buffersize = 10240;
        int speed = 0;
        _Response.AddHeader("Accept-Ranges", "bytes");
        _Response.Buffer = false;
        if (_Request.Headers["Range"] != null)
        {
            _Response.StatusCode = 206;
            // Only the first range is honoured. Splitting on '=' and '-' turns bytes=100-499 into
            // [bytes,100,499] and bytes=-500 into [bytes,,500].
            string[] range = _Request.Headers["Range"].Split(',')[0].Split(new char[] { '=', '-' });
            // An empty start means a suffix range covering the last N bytes, clamped at byte 0
            // when N exceeds Size.
            if (range[1].Trim() == "")
            {
                dataToRead = System.Math.Max(0, checked(Size - System.Convert.ToInt64(range[2])));
            }
            else
            {
                dataToRead = System.Convert.ToInt64(range[1]);
                if (range.Length > 2 && range[2].Trim() != "")
                {
                    endPos = System.Math.Min(System.Convert.ToInt64(range[2]), checked(Size - 1));
                }
            }
        }
        // For example, Size 25000 with Range bytes=100- gives start 100, end 24999 and
        // Content-Length 24900.
        _Response.AddHeader("Content-Length", checked(endPos + 1 - dataToRead).ToString());
        if (_Request.Headers["Range"] != null)
        {
            _Response.AddHeader("Content-Range", string.Format(" bytes {0}-{1}/{2}", dataToRead, endPos, Size));
        }
        _Response.AddHeader("Connection", "Keep-Alive");
        _Response.ContentType = "application/octet-stream";
        //'文件存储名称（非实际名称）输出
        _Response.AddHeader("Content-Disposition", "attachment;filename=" + System.Web.HttpUtility.UrlEncode(FileName, System.Text.Encoding.UTF8));

        //文件块个数
        int Offsets = checked((int)System.Math.Round(System.Math.Floor((double)(endPos + 1 - dataToRead) / buffersize)) + 1);
        // The chunk count is the span divided by 10240, rounded down, plus one. For 24900 bytes
        // that gives 3 chunks at offsets 100, 10340 and 20580, and the last chunk is 24900 mod
        // 10240 = 4420 bytes.
        for (int offset = 0; offset <= Offsets - 1; offset++)
        {
            if (_Response.IsClientConnected)
            {
                long len = buffersize;
                if (offset == Offsets - 1)
                {
                    len = checked((int)((endPos + 1 - dataToRead) % buffersize));
                }

                _Response.BinaryWrite(this.GetCont(Cid, intID, checked((int)dataToRead + buffersize * offset), (int)len)); //每次输出长度
                System.Threading.Thread.Sleep(speed);
            }
            else
            {
                // Once the client has gone, setting offset to the count ends the loop without
                // fetching further chunks.
                offset = (int)Offsets;
            }
        }
        return true;
    }

    /// <summary>
    /// Reads length bytes from offset of file Id under Cid through a fresh connection. It returns
    /// the first cell of the first result row as the byte array.
    /// </summary>
    public byte[] GetCont(long Cid, int Id, int offset, int length)
    {
        ZaltaTro.ClTo_R.Cls_ReadFileContent oRFileContent = new ZaltaTro.ClTo_R.Cls_ReadFileContent();
        System.Data.SqlClient.SqlConnection cn = ASClass.DbConn.GetConn(_svName, _dbName);
        oRFileContent.CID = Cid;
        oRFileContent.ID = Id;
        oRFileContent.offset = offset;
        oRFileContent.length = length;
        oRFileContent.OperationUid = ASClass.DbConn.UserID;
        oRFileContent.Password = ASClass.DbConn.UserPsw;
        // StartOK is 9 for the chunk at offset 0 and 0 for every later chunk. Id 0 reads from
        // Files, and any other Id reads from Files_Ext.
        oRFileContent.StartOK = Microsoft.VisualBasic.CompilerServices.Conversions.ToShort(Microsoft.VisualBasic.Interaction.IIf(offset == 0, 9, 0));
        oRFileContent.TableName = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Interaction.IIf(Id == 0, "Files", "Files_Ext")); //文件转储表名
        try
        {
            System.Data.DataTable dt = oRFileContent.ReadFileContent(ref cn);
            byte[] buffer = (byte[])dt.Rows[0][0];
            return buffer;
        }
        finally
        {
            cn.Close();
        }
    }
}
