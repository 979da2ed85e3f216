/*
 * Streams one stored file to the browser as a download, with support for HTTP byte-range requests.
 * Page_Load first calls GetSvDb to fill _svName and _dbName, which every later connection uses,
 * then calls ResponseFile. ResponseFile looks up the file's size and name by the CID and Sequence
 * query values, and works out the byte range from the Range header. It then sends the data in
 * 10240-byte chunks, each fetched by GetCont on its own freshly opened and closed connection.
 */
using System;
using System.Web;
using System.Data;
using Microsoft.VisualBasic;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_R;



/// <summary>
/// Summary description for download.
/// </summary>
public class Web_Download : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{

	#region Web 窗体设计器生成的代码
	protected System.Web.UI.HtmlControls.HtmlForm form1;
	/// <summary>
	/// Set by GetSvDb and read by every GetConn call, so GetSvDb must run before ResponseFile or
	/// GetCont.
	/// </summary>
	private string _svName;
	private string _dbName;

	public Web_Download()
	{
	    this.Load += new System.EventHandler(this.Page_Load);
	}
	#endregion
    protected System.Web.Profile.DefaultProfile Profile
    {
        get { return (System.Web.Profile.DefaultProfile)Context.Profile; }
    }

    protected ASP.global_asax ApplicationInstance
    {
        get { return (ASP.global_asax)Context.ApplicationInstance; }
    }
	public void  GetSvDb()
	{
	    //the site's own server and database (SysInitVal.ini), whose guest and role login the page uses; never ones the query names
	    _svName=ASClass.DbConn.SvName;
	    _dbName=ASClass.DbConn.DbName;
	}
	protected void Page_Load(object sender, System.EventArgs e)
	{
		// Clearing first and ending after keeps any page markup out of the binary body.
		Page.Response.Clear();
		GetSvDb();
		bool OK  = ResponseFile(this.Page.Request, this.Page.Response, 1024000);
		if (!OK)
		{
			Response.Write( "下载文件出错！" );
		}
		Page.Response.End(); 
	}
	

	/**//// <summary>
	/// 写入指定文件到 Http 回应的输出流。可处理大文件，并支持断点续传。
	/// </summary>
	/// <param name="_Request">Http 请求。</param>
	/// <param name="_Response">Http 回应。</param>
	/// <param name="_speed">下载速度。指每秒下载字节数。</param>
    


	public bool ResponseFile(HttpRequest _Request, HttpResponse _Response, long _speed)
	{
       

		long cid = Convert.ToInt64( Request.QueryString["CID"]);
		int sequc = Convert.ToInt32( Request.QueryString["Sequence"] );

		//
		// 第一步： 读取文件尺寸

		//读取文件尺寸
        ZaltaTro.ClTo_G.Cls_GetFileList getfile1 = new Cls_GetFileList();
        System.Data.SqlClient.SqlConnection conn = ASClass.DbConn.GetConn(_svName, _dbName);
        getfile1.CID = cid;
        getfile1.OperationUid = ASClass.DbConn.UserID;
        getfile1.Password = ASClass.DbConn.UserPsw;
        System.Data.DataTable getfiletb1;
        try
        {
            getfiletb1 = getfile1.GetFileList(ref conn);
        }
        finally
        {
            conn.Close();
        }

		// Picks the row for the requested Sequence, and fileRows[0] below throws if none matches.
		DataRow[] fileRows = getfiletb1.Select("Sequence=" +  sequc.ToString());

		long fileSize = Convert.ToInt64( fileRows[0]["size"]);
		string p_SourceFileName=Convert.ToString( fileRows[0]["Subject"] ) + Convert.ToString( fileRows[0]["Suffix"] );
		//
		// 第二步： 读取文件内容 

        


		long startPosition = 0;			//断点续传点
		long endPosition = fileSize - 1;
		int speed = 10240;				//每次读取10K字节
		//----------------------
		// 从请求头中获得断点续传点
		//----------------------
		_Response.AddHeader("Accept-Ranges", "bytes");
		// With buffering off, each chunk is sent as it is written, so a large file never sits
		// whole in memory.
		_Response.Buffer =false;

		if (_Request.Headers["Range"] != null)
		{	//如果有断点续传点则继续断点续传
			_Response.StatusCode = 206;
			// Only the first range before a comma is used: "bytes=500-999" splits to
			// ["bytes","500","999"], and "bytes=-500" splits to ["bytes","","500"].
			string[] range = _Request.Headers["Range"].Split(',')[0].Split(new char[]{'=', '-'});
			// An empty start means a suffix range, so with fileSize 2000 and "-500" the start is
			// 1500 and the end stays at 1999.
			if (range[1].Trim() == "")
				startPosition = Math.Max(0, fileSize - Convert.ToInt64(range[2]));
			else
			{
				startPosition = Convert.ToInt64(range[1]);
				if (range.Length > 2 && range[2].Trim() != "")
					endPosition = Math.Min(Convert.ToInt64(range[2]), fileSize - 1);
			}
		}
	
		// Inclusive bounds, so 500-999 gives 500 bytes.
		_Response.AddHeader("Content-Length", ( endPosition + 1 - startPosition ).ToString());
		if (_Request.Headers["Range"] != null)
		{
			_Response.AddHeader("Content-Range", string.Format(" bytes {0}-{1}/{2}", startPosition, endPosition, fileSize));
		}
		_Response.AddHeader("Connection", "Keep-Alive");
	
		_Response.ContentType = "application/octet-stream";
		_Response.AddHeader("Content-Disposition", "attachment;filename=" + HttpUtility.UrlEncode(p_SourceFileName,System.Text.Encoding.UTF8));
		//----------------------
		// 检查最后的数据段尺寸。如果尺寸足够第N个数据段，则读取N个数据段。
		//----------------------
		int totalSendNum =  (int)Math.Round( Math.Floor( (double)(endPosition + 1 - startPosition) /(double)speed  ) ) + 1; 

		//----------------------
		// 每次读取speed个字节，直到读完最后一个数据段。
		//----------------------
		for (int j = 0; j <= totalSendNum - 1; j++)
		{ 
			// Stops reading from the database once the client has gone, and the method still
			// returns true.
			if(!_Response.IsClientConnected ) 
			{ 
				break; 
			} 
			int sendNumber = speed; 
			if (j == totalSendNum - 1) 
			{ 
				sendNumber = (int)((endPosition + 1 - startPosition) % speed); 
			} 
			// Each chunk's offset is the range start plus the chunk index times 10240.
			_Response.BinaryWrite(GetCont(cid,sequc,(int)startPosition + speed*j,sendNumber));
			System.Threading.Thread.Sleep(0); 
		}
		return true;
	}

	#region 读取模式，读取二进制数组
	public  byte[] GetCont(long Cid,int Id,int offset,int length)
	{
        System.Data.SqlClient.SqlConnection conn = ASClass.DbConn.GetConn(_svName, _dbName);
        Cls_ReadFileContent subRead = new Cls_ReadFileContent();
        subRead.CID = Cid;
        subRead.ID = Id;
        subRead.offset = offset;
        subRead.length = length;
        subRead.OperationUid = ASClass.DbConn.UserID;
        subRead.Password = ASClass.DbConn.UserPsw;
        // Passes 9 only for the read at offset 0 and 0 for every later one.
        subRead.StartOK = Convert.ToInt16(Interaction.IIf(offset == 0, 9, 0));
        // Sequence 0 reads from Files, and any other value reads from Files_Ext.
        subRead.TableName = (string)Interaction.IIf(Id == 0, "Files", "Files_Ext");
        try
        {
            System.Data.DataTable ddb = subRead.ReadFileContent(ref conn);
            // The content is the first cell of the first returned row, and the finally block
            // closes the connection even when the read throws.
            return (byte[])ddb.Rows[0][0];
        }
        finally
        {
            conn.Close();
        }
        
	}
	#endregion
	
}
