/*
 * Static helpers for the chat pages. They turn database and request values into non-null defaults,
 * move text to and from GB2312 byte arrays, work out folders of the current request, and open
 * database connections through UserConn. Every byte conversion here uses GB2312, so Cbyte,
 * GetContent, Cstring and WriteContent all agree on the same code page. WriteContent brings these
 * pieces together: it opens a connection with GetDbcon, encodes the text, hands the bytes to
 * ClToMod.rsToBin and then closes the connection. The request-based members read
 * HttpContext.Current, so they need a request in progress.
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
using System.Text;
using ZaltaTro;
using GARRAVEX.UserConn;
using GARRAVEX.Html;
using GARRAVEX.MisTable;

namespace Chat.ChatNew
{
    /// <summary>
    /// Utility 的摘要说明
    /// </summary>
    public class ChatUtility
    {
        public ChatUtility()
        { }

        /// <summary>
        /// 转换为guid
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public static Guid ToGuid(object val)
        {
            // Only a boxed Guid or a string is accepted. A string must be in a Guid format or the
            // Guid constructor throws, and any other value, null included, raises the generic
            // exception below.
            if (val is Guid)
                return ((Guid)val);
            else if (val is string)
                return (new Guid(val.ToString()));
            else
                throw new Exception("Unable convert to Guid!");
        }


        /// <summary>
        /// 获取查询字段的参数
        /// </summary>
        /// <param name="paraname"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        public static object GetQueryString(string paraname, string type)
        {
            // The HttpRequest indexer searches the query string, form, cookies and server
            // variables in turn, and gives null when none of them has the name.
            object strtmp = System.Web.HttpContext.Current.Request[paraname];
            // Only a missing value is replaced. A present value comes back as its raw string even
            // for "int" or "bool", so GetQueryString("id","int") gives boxed 0 when id is absent
            // but the string "12" for id=12. An unknown type leaves null.
            if (strtmp == null)
            {
                if (type == "int")
                    strtmp = 0;
                if (type == "string")
                    strtmp = string.Empty;
                if (type == "bool")
                    strtmp = false;
            }
            return strtmp;
        }

        /// <summary>
        /// 转换object为空值
        /// </summary>
        /// <param name="obvalue"></param>
        /// <returns></returns>
        public static object GetNotNullValue(object obvalue, string type)
        {
            // Uses the same defaults as GetQueryString but also catches DBNull from data rows. Any
            // other value passes through untouched, whatever type says.
            if (obvalue == null || Convert.IsDBNull(obvalue))
            {
                if (type == "int")
                    obvalue = 0;
                if (type == "string")
                    obvalue = string.Empty;
                if (type == "bool")
                    obvalue = false;
            }
            return obvalue;
        }

        public static string strNotNullValue(object obvalue)
        {
            if (obvalue == null || Convert.IsDBNull(obvalue))
            {
                return string.Empty;
            }
            // The cast needs an actual string; any other type throws InvalidCastException.
            return (string)obvalue;
        }

        public static int intNotNullValue(object obvalue)
        {
            if (obvalue == null || Convert.IsDBNull(obvalue))
            {
                return 0;
            }
            // Convert.ToInt32 also parses strings and narrows other numbers, so "12" gives 12 and
            // a decimal 2.5 gives 2 by round-half-to-even.
            return Convert.ToInt32(obvalue);
        }

        public static string Cstring(object oby)
        {
            // DBNull gives an empty string. Any other value must be a byte array, and an empty
            // array also ends as an empty string.
            if (Convert.IsDBNull(oby))
            { return string.Empty; }
            string content = string.Empty;
            byte[] byteContent = (byte[])oby;
            if (byteContent.Length > 0)
            {
                Encoding encoding = Encoding.GetEncoding("gb2312");
                content = encoding.GetString(byteContent, 0, byteContent.Length);
            }
            return content;
        }

        public static byte[] Cbyte(object obc)
        {
            // Null or DBNull first becomes an empty string, which encodes to a zero-length array.
            string tmp = strNotNullValue(obc);
            return System.Text.Encoding.GetEncoding("GB2312").GetBytes(tmp);
        }

        public static byte[] bytNotNullValue(object obvalue)
        {
            if (obvalue == null || Convert.IsDBNull(obvalue))
            {
                // The fallback is a one-element array holding a zero byte, not an empty array, so
                // a later Length == 0 test sees it as content.
                byte[] temp = new byte[1];
                return temp;
            }
            return (byte[])obvalue;
        }

        /// <summary>
        /// 获取客户端路径
        /// </summary>
        /// <returns></returns>
        public static string GetClientPath()
        {
            // For example "/app/ChatNew/room.aspx" gives "/app/ChatNew", with no trailing slash.
            string a = HttpContext.Current.Request.Path;
            return a.Substring(0, a.LastIndexOf("/"));
        }

        /// <summary>
        /// 获取服务器端当前路径
        /// </summary>
        /// <returns></returns>
        public static string GetRequestPath()
        {
            string a = HttpContext.Current.Request.PhysicalPath;
            // The same cut on the physical path, so "D:\site\ChatNew\room.aspx" gives
            // "D:\site\ChatNew".
            return a.Substring(0, a.LastIndexOf("\\"));

        }

        /// <summary>
        /// 转换binary为string
        /// </summary>
        /// <param name="byteContent"></param>
        /// <returns></returns>
        public static string GetContent(object byteContent)
        {
            // DBNull, null and an empty array each return an empty string before decoding. A value
            // that is not a byte array throws at the cast.
            if (Convert.IsDBNull(byteContent))
            { return string.Empty; }
            if (byteContent == null)
            { return string.Empty; }
            if (((byte[])byteContent).Length == 0)
            { return string.Empty; }
            return Encoding.GetEncoding("GB2312").GetString((byte[])byteContent);

        }


        /// <summary>
        /// 创建数据库链接
        /// </summary>
        /// <returns></returns>
        public static SqlConnection GetDbcon()
        {
            // The caller owns the returned connection and must close it, as WriteContent does.
            UserConn DB = new UserConn();
            return DB.GetSqlDBconn();
        }

        public static SqlConnection GetDbcon(ref int UID)
        {
            UserConn DB = new UserConn();
            // Through the ref parameter the caller gets the UID that the same UserConn instance
            // resolved, along with its connection.
            UID = DB.UserUID;
            return DB.GetSqlDBconn();
        }

        /// <summary>
        /// 过滤图片
        /// </summary>
        public static PictureMessage FilterHtmlStr(HttpFileCollection FilesList, string Message, int NewMsgId)
        {
            // The message id and text are set on ReplaceImg before ReplaceStrImg runs with the
            // uploaded files.
            ReplaceImg reimg = new ReplaceImg();
            reimg.pDayBookID = NewMsgId;
            reimg.pPostil = Message;
            return reimg.ReplaceStrImg(FilesList);
        }

        /// <summary>
        /// 向数据库中写入内容
        /// </summary>
        /// <param name="table"></param>
        /// <param name="id"></param>
        /// <param name="uid"></param>
        /// <param name="content"></param>
        /// <returns></returns>
        public static Boolean WriteContent(string table, long id, int uid, string content)
        {
            //向数据库中写入最终的要记录的内容
            SqlConnection conn = GetDbcon();
            // Encoded as GB2312 so that GetContent and Cstring decode it back the same way.
            byte[] byts = Encoding.GetEncoding("GB2312").GetBytes(content);
            // The bytes are stored for this id and uid in the named table, with ".html" as the
            // extension argument. Any non-zero return counts as success below.
            int rv = ClToMod.rsToBin(ref byts, id, uid, ".html", table, conn, "", 0);
            if (conn != null)
            {
                conn.Close();
            }
            return rv != 0;
        }

    }
}
