/*
 * Static helpers for the chat pages: they turn request parameters and database values that may be
 * null or DBNull into usable defaults, convert text to and from GB2312 bytes, and derive folder
 * paths from the current request. Database connections come from a new GARRAVEX.UserConn.UserConn
 * on each call. WriteContent uses such a connection to store GB2312-encoded content through
 * ZaltaTro.ClToMod.rsToBin and closes it afterwards. Several members read HttpContext.Current, so
 * they work only inside a web request.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.IO;
using ZaltaTro;
namespace Chat.ChatCls
{
    #region 辅助类
    /// <summary>
    /// 公用类，功能方法
    /// </summary>
    public class ChatUtility
    {
        public ChatUtility(){}

        /// <summary>
        /// 将异构数据转换为Guid类型
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        static public Guid ToGuid(object val)
        {

            
            // A Guid is returned unchanged, and a string is parsed by the Guid constructor, which
            // throws on a malformed value; null matches neither test and ends in the generic
            // exception below.
            if (val is Guid)
                return (Guid)val;
            else if (val is string)
                return new Guid(val.ToString());
            else
                throw new Exception("Unable convert to Guid!");
        }

        /// <summary>
        /// 获取Request.QueryString
        /// </summary>
        /// <param name="paraname"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        static public object GetQueryString(string paraname,string type)
        {
            object obvalue=null;
            // HttpRequest's indexer searches the query string, form, cookies and server variables
            // in turn, so a form field or cookie with the same name also matches.
            obvalue=HttpContext.Current.Request[paraname];
            // Defaults apply only when the parameter is absent; a present value stays a string, so
            // with type "int" and ?id=5 the result is the string "5", not the int 5. A type other
            // than "int", "string" or "bool" leaves null.
            if(obvalue==null)
            {
                if(type=="int")
                {
                    obvalue=0;
                }
                if(type=="string")
                {
                    obvalue=String.Empty;
                }
                if(type=="bool")
                {
                    obvalue=false;
                }
            }
            return obvalue;
        }

        /// <summary>
        /// 获取可能为空的字段的值，获取前先判断是否为null，
        /// 可以在SQL的查询语句上判断
        /// 如果为空，就取得类型对应的默认值
        /// 空为null或是Convert.IsDBNull()为真
        /// </summary>
        /// <param name="obvalue">object对象</param>
        /// <param name="type">类型字符串或是自定类型名</param>
        /// <returns></returns>
        static public object GetNotNullValue(object obvalue,string type)
        {

             // Null and DBNull are treated alike; any other value is returned as is, without
             // conversion to the named type, and an unknown type name returns the original null or
             // DBNull.
             if(obvalue==null || System.Convert.IsDBNull(obvalue))
             {
                 if(type=="int")
                 {
                     obvalue=0;
                 }
                 if(type=="string")
                 {
                     obvalue=String.Empty;
                 }
                 if(type=="bool")
                 {
                     obvalue=false;
                 }
             }

            return obvalue;
        }

        /// <summary>
        /// 如果是NullValue的话，取String.Empty
        /// 否则返回值
        /// 如果不是指定类型，会出现异常
        /// 所以不推荐使用
        /// 请用GetNotNullValue()
        /// </summary>
        /// <param name="obvalue"></param>
        /// <returns></returns>
        static public string strNotNullValue(object obvalue)
        {
            if(obvalue==null || System.Convert.IsDBNull(obvalue))
            {
                return String.Empty;
            }

             // A non-null value that is not a string throws InvalidCastException here.
             return (string)obvalue;
        }

        /// <summary>
        /// 如果对象值是null ，返回0
        /// </summary>
        /// <param name="obvalue"></param>
        /// <returns></returns>
        static public int intNotNullValue(object obvalue)
        {
            if(obvalue==null || System.Convert.IsDBNull(obvalue))
            {
                return 0;
            }

            // Convert.ToInt32 accepts numeric types and numeric strings, so "42" gives 42, while
            // other text throws FormatException.
            return Convert.ToInt32(obvalue);
        }

        /// <summary>
        /// 将byte转成字符串
        /// </summary>
        /// <param name="oby"></param>
        /// <returns></returns>
        static public string Cstring(object oby)
        {
            // Only DBNull is checked: a plain null casts to a null array and throws at Length, and
            // a value that is not a byte[] throws InvalidCastException.
            if(System.Convert.IsDBNull(oby))
            {
                return String.Empty;
            }

            string strVal=String.Empty;
            byte[] byVal=(byte[])oby;
            // An empty array skips decoding and yields the empty string.
            if( byVal.Length>0)
            {
                System.Text.Encoding vGB2312=System.Text.Encoding.GetEncoding("gb2312");
                strVal=vGB2312.GetString(byVal,0,byVal.Length);

            }

            return strVal;
        }

        /// <summary>
        /// 将string转成byte[](GB2312编码)
        /// </summary>
        /// <param name="obc"></param>
        /// <returns></returns>
        static public byte[] Cbyte(object obc)
        {
            // Going through strNotNullValue maps null and DBNull to an empty string and so to an
            // empty byte array.
            string strTmp=strNotNullValue(obc);

            return System.Text.Encoding.GetEncoding("GB2312").GetBytes(strTmp);
        }

        /// <summary>
        /// 如果value==null或是和DBNull.Value相等
        /// 就返回一个长度为1的byte
        /// </summary>
        /// <param name="obvalue"></param>
        /// <returns></returns>
        static public byte[] bytNotNullValue(object obvalue)
        {
            if(obvalue==null || System.Convert.IsDBNull(obvalue))
            {
                // The new array holds one zero byte, so callers get a one-element array rather
                // than an empty one.
                byte[] by=new byte[1];
                return by;
            }

            return (byte[])obvalue;
        }

        /// <summary>
        /// 从Request构造出当前Path
        /// </summary>
        /// <returns></returns>
        static public string GetClientPath()
        {
            string requestPath=HttpContext.Current.Request.Path;
            // Cuts at the last slash: "/a/b.aspx" gives "/a", and a page at the root such as
            // "/default.aspx" gives an empty string.
            return requestPath.Substring(0,requestPath.LastIndexOf("/"));
        }

        static public string GetRequestPath()
        {
            string requestPath=HttpContext.Current.Request.PhysicalPath;
            // Same cut on the physical file path at the last backslash, giving the folder that
            // holds the requested file.
            return requestPath.Substring(0,requestPath.LastIndexOf("\\"));
        }

        /// <summary>
        /// 将Byte类型转化为串
        /// </summary>
        /// <param name="byteContent"></param>
        /// <returns></returns>
        static public string GetContent(object byteContent)
        {
            // Unlike Cstring, null and an empty array are handled here as well; each of the three
            // gives an empty string before any GB2312 decode.
            if (System.Convert.IsDBNull(byteContent))
                return String.Empty;

            if (byteContent == null)
                return String.Empty;

            if (((byte[])byteContent).Length == 0)
                return String.Empty;

            return System.Text.Encoding.GetEncoding("GB2312").GetString((byte[])byteContent);
        }

        static public SqlConnection GetDbcon()
        {
            // Each call builds a new UserConn and returns its connection; the caller owns it and
            // must close it, as WriteContent does.
            GARRAVEX.UserConn.UserConn uconn = new GARRAVEX.UserConn.UserConn();
            return uconn.GetSqlDBconn();
        }

        static public SqlConnection GetDbcon(ref int UID)
        {
            GARRAVEX.UserConn.UserConn uconn = new GARRAVEX.UserConn.UserConn();
            // UID is filled from the same UserConn instance that supplies the connection.
            UID = uconn.UserUID;
            return uconn.GetSqlDBconn();
        }
        #region//图片上传
        /// <summary>
        /// 图片上传
        /// </summary>
        /// <param name="FilesList"></param>
        /// <param name="Message"></param>
        /// <param name="NewMsgId"></param>
        public static PictureMessage FilterHtmlStr(HttpFileCollection FilesList, string Message, int NewMsgId)
        {
            // The message id and text are set on the ReplaceImg object before ReplaceStrImg
            // receives the uploaded files, and its PictureMessage is returned as it is.
            GARRAVEX.Html.ReplaceImg rpimg = new GARRAVEX.Html.ReplaceImg();
            rpimg.pDayBookID = NewMsgId;
            rpimg.pPostil = Message;
            return rpimg.ReplaceStrImg(FilesList);
        }
        #endregion

        /// <summary>
        /// 调用ZaltaTro组件写blob
        /// </summary>
        /// <param name="table">存储表</param>
        /// <param name="id">odno</param>
        /// <param name="uid">医生号码</param>
        /// <returns></returns>
        static public bool WriteContent(string table, long id, int uid, string content)
        {
            SqlConnection objConn = GetDbcon();
            //构建存储内容
            System.Text.Encoding vGB2312=System.Text.Encoding.GetEncoding("GB2312");
            // Content is stored as GB2312 bytes, the same encoding GetContent and Cstring use when
            // reading bytes back.
            byte[] byData = vGB2312.GetBytes(content);

            // byData goes by ref together with the id, uid, the ".html" extension, the target
            // table and the connection; the result is kept as an int status.
            int rv = ZaltaTro.ClToMod.rsToBin(ref byData, id, uid, ".html", table, objConn,"",(short)0);
            if (objConn != null) objConn.Close();
            // Any nonzero status from rsToBin counts as success.
            return rv != 0;

        }

        /// <summary>
        /// 为文本加上用户标旗
        /// </summary>
        /// <param name="text">消息内容 对话颜色 对话风格</param>
        /// <returns></returns>
        public static string MakeServerMessage(string text)
        {
            return string.Format(ConstConfig.msg, ConstConfig.serverstyle, text);
        }

    }
    #endregion
}
