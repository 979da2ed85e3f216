/*
 * Shared helpers for the SMS code. They check whether text parses as a date, is all ASCII digits
 * or looks like a mobile number, and build quoted SQL literals by doubling single quotes. They
 * also map DBNull column values to defaults, read and write INI settings under the application
 * base folder through ZaltaTro.ClToMod, and split long message text into segments. The three
 * splitters differ in how they measure a segment, by GB2312 bytes or by characters, and in which
 * continuation markers they add. Each walks the text once, closes a segment at the limit and steps
 * the index back so the overflowing character starts the next segment.
 */
using System;
using System.Collections;
using System.Web;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using ZaltaTro;

namespace _mireMexSMS
{
    /// <summary>
    /// 实用方法类
    /// </summary>
    public class SMSUtil
    {
        public SMSUtil()
        {
        }

        #region 数据格式

        /// <summary>
        /// 判断字符串是否可以转换为DateTime类型
        /// </summary>
        /// <param name="date"></param>
        /// <returns></returns>
        public static bool IsDate(string date)
        {
            // DateTime.Parse uses the current culture; any exception, including the one thrown for
            // null, gives false.
            try
            {
                DateTime.Parse(date);
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 判断是否是数字
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static bool IsNumeric(string str)
        {
            // Null and empty strings are rejected before encoding.
            if (str == null || str.Length == 0)	//验证这个参数是否为空
                return false;						//是，就返回False
            ASCIIEncoding ascii = new ASCIIEncoding();//new ASCIIEncoding 的实例
            // ASCIIEncoding turns each non-ASCII character into '?', which fails the digit test,
            // so full-width digits are rejected.
            byte[] bytestr = ascii.GetBytes(str);	//把string类型的参数保存到数组里

            foreach (byte c in bytestr)	//遍历这个数组里的内容
            {
                // Only codes 48 to 57, the ASCII digits '0' to '9', pass; signs, decimal points
                // and spaces give false, so "-1" and "1.5" are not numeric.
                if (c < 48 || c > 57)	//判断是否为数字
                {
                    return false;			//不是，就返回False
                }
            }
            return true;							//是，就返回True
        }
        #endregion

        #region 字符串处理

        /// <summary>
        /// 字符串格式化，主要是为了防止SQL攻击
        /// </summary>
        /// <param name="strInput"></param>
        /// <returns></returns>
        public static string SafeFormat(string strInput)
        {
            // Trims first, then doubles each single quote: " it's " becomes "it''s". A null input
            // throws NullReferenceException.
            return strInput.Trim().Replace("'", "''");
        }

        /// <summary>
        /// 组合数据库操作字符串
        /// </summary>
        /// <param name="paramStr"></param>
        /// <returns></returns>
        public static string ToSqlString(string paramStr)
        {
            // Wraps the escaped text in single quotes: it's becomes 'it''s'.
            return "'" + SafeFormat(paramStr) + "'";
        }

        /// <summary>
        /// 组合数据库操作字符串
        /// </summary>
        /// <param name="paramStr"></param>
        /// <returns></returns>
        public static string ToSqlLikeString(string paramStr)
        {
            return "'%" + SafeFormat(paramStr) + "%'";
        }

        /// <summary>
        /// 设置查询时间范围为当天最后时刻
        /// </summary>
        /// <param name="paramDate"></param>
        /// <returns></returns>
        public static string ToSqlEndDate(string paramDate)
        {
            // Appends 23:59:59 to the date text before quoting, so a date-only value compares as
            // the last second of that day.
            return SMSUtil.ToSqlString(paramDate + " 23:59:59");
        }

        /// <summary>
        /// 将null转为""
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static string TrimNull(object obj)
        {
            // Only DBNull is mapped; a C# null is not DBNull and throws at ToString.
            if (obj is DBNull)
            {
                return "";
            }
            else
            {
                return obj.ToString().Trim();
            }
        }

        /// <summary>
        /// 将null转换为0
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static int TrimIntNull(object obj)
        {
            if (obj is DBNull)
            {
                return 0;
            }
            else
            {
                // Parsing goes through ToString, so 12 or "12" gives 12, while "1.5" throws
                // FormatException.
                return int.Parse(obj.ToString());
            }
        }

        /// <summary>
        /// 将null转换为-1
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static short TrimShortNull(object obj)
        {
            if (obj is DBNull)
            {
                // DBNull gives -1 here, not 0 as in TrimIntNull.
                return -1;
            }
            else
            {
                return short.Parse(obj.ToString());
            }
        }

        /// <summary>
        /// 将null取为默认decimal
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static decimal TrimDecimalNull(object obj)
        {
            if (obj is DBNull)
            {
                return AppConst.DecimalNull;
            }
            else
            {
                return decimal.Parse(obj.ToString());
            }
        }

        /// <summary>
        /// 将null取为默认的DateTime
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public static DateTime TrimDateNull(object obj)
        {
            if (obj is DBNull)
            {
                return AppConst.DateTimeNull;
            }
            else
            {
                return DateTime.Parse(obj.ToString());
            }
        }

        #endregion


        #region 特殊处理

        /// <summary>
        /// 用MD5算法对字符串加密
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static string GetMD5(string str)
        {
            //默认为Unicode加密
            byte[] bytes = Encoding.Unicode.GetBytes(str);
            //Create MD5 object
            System.Security.Cryptography.MD5 md5 = new System.Security.Cryptography.MD5CryptoServiceProvider();
            //Calculate hash
            byte[] hash = md5.ComputeHash(bytes);
            //Return hash string result
            return Encoding.Unicode.GetString(hash);
        }

        /// <summary>
        /// 得到INI文件信息
        /// </summary>
        /// <returns></returns>
        public static string gCfgInfo(string paraName)
        {
            // The INI file sits in the application base folder, and values are read from its SMS
            // section.
            string strFileName = AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "\\SysInitVal.ini";
            return ClToMod.sGetINI(strFileName, "SMS", paraName, "");
        }

        /// <summary>
        /// 输出信息至INI文件
        /// </summary>
        /// <param name="iniFile"></param>
        /// <param name="Sec"></param>
        /// <param name="errName"></param>
        /// <param name="errValue"></param>
        public static void WriteDebugInfo(string iniFile, string Sec, string errName, string errValue)
        {
            string strErrName = "";
            string strErrValue = "";

            // The file name is taken relative to the application base folder.
            string strFileName = AppDomain.CurrentDomain.SetupInformation.ApplicationBase + "\\" + iniFile;

            strErrName = errName;
            strErrValue = errValue;
            // WriteIni takes the section, key and value by ref, so they are passed as variables.
            ClToMod.WriteIni(strFileName, ref Sec, ref strErrName, ref strErrValue);
        }

        /// <summary>
        /// 验证手机号格式
        /// </summary>
        /// <param name="PhoneNum"></param>
        /// <returns></returns>
        public static bool CheckCellNumber(string PhoneNum)
        {
            // The exact string "1861" is accepted without the pattern check.
            if (PhoneNum == "1861")
            {
                return true;
            }
            // Matches an optional +86 or 86 prefix, then 13 or 15 and nine more digits, or any
            // text that ends in 1060 followed by 10 or 11 digits.
            Regex regex = new Regex("^(?:(?:(?:\\+86)|(?:86))?(?:(?:13)|(?:15))\\d{9}$)|(1060\\d{10,11}$)");
            return regex.IsMatch(PhoneNum);
        }

        /// <summary>
        /// 设置短信内容
        /// </summary>
        /// <param name="stringToSub"></param>
        /// <returns></returns>
        public static string[] SubStrByByte(string stringToSub)
        {
            Regex regex = new Regex("[一-龥]+", RegexOptions.Compiled);
            // The segment limit is 140 GB2312 bytes, where an ASCII character counts 1 byte and a
            // Chinese character 2.
            int subLength = 140;
            char[] characters = stringToSub.ToCharArray();
            int length = Encoding.GetEncoding("GB2312").GetByteCount(stringToSub);
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            int segmentBytes = 0;
            // Text that fits in 140 bytes stays one segment; longer text starts each segment's
            // count at 4 bytes, reserving room for the marker.
            if (length <= 140)
            {
                segmentBytes = 0;
            }
            else
            {
                segmentBytes = 4;
            }
            for (int i = 0; i < characters.Length; i++)
            {
                // Each character's own byte count is added before the limit check.
                int byteCount = Encoding.GetEncoding("GB2312").GetByteCount(characters[i].ToString());
                segmentBytes += byteCount;
                if (segmentBytes <= subLength)
                {
                    stringBuilder.Append(characters[i]);
                }
                else
                {
                    // This count covers only the characters already in the segment, without the 4
                    // reserved bytes, and the 5-byte marker must fit after them.
                    byteCount = Encoding.GetEncoding("GB2312").GetByteCount(stringBuilder.ToString());
                    // If the segment is already within 5 bytes of the limit, its last character is
                    // removed to make room for the marker, and i is decremented. The character
                    // that caused the overflow, and any removed character, is read again for the
                    // next segment.
                    if (byteCount > subLength - 5)
                    {
                        stringBuilder.Remove(stringBuilder.Length - 1, 1);
                        i--;
                    }
                    // Example, 100 Chinese characters (200 bytes): the count starts at 4, and the
                    // 69th character would bring it to 142. The segment holds 136 bytes, over 135,
                    // so its 68th character is dropped, and the two decrements make the next pass
                    // start at that character. Segment one is 67 characters plus the marker, and
                    // segment two is the remaining 33.
                    i--;
                    stringBuilder.Append("(续上");
                    arrayList.Add(stringBuilder.ToString());
                    if (length <= 140)
                    {
                        segmentBytes = 0;
                    }
                    else
                    {
                        segmentBytes = 4;
                    }
                    stringBuilder.Length = 0;
                }
            }
            // The last segment gets no marker; an empty input yields an empty array.
            if (stringBuilder.Length > 0)
            {
                arrayList.Add(stringBuilder.ToString());
            }
            return (string[])arrayList.ToArray(typeof(string));

        }

        /// <summary>
        /// 短信内容按字符截取
        /// </summary>
        /// <param name="stringToSub"></param>
        /// <returns></returns>
        public static string[] SubStrByChar(string stringToSub)
        {
            // The limit is 70 characters; longer text starts each segment's count at 3, the length
            // of the marker appended to it.
            int subLength = 70;
            char[] characters = stringToSub.ToCharArray();
            int length = stringToSub.Length;
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            int segmentLength = 0;
            if (length > subLength)
            {
                segmentLength = 3;
            }
            // Example, 100 characters: counts 3 to 69 take 67 characters and the 68th triggers the
            // split, giving 67 characters plus the marker (70 in all), then the remaining 33 with
            // no marker.
            for (int i = 0; i < characters.Length; i++)
            {
                if (segmentLength < subLength)
                {
                    stringBuilder.Append(characters[i]);
                }
                else
                {
                    stringBuilder.Append("(续上");
                    arrayList.Add(stringBuilder.ToString());
                    if (length > subLength)
                    {
                        // The count is set to 2 because the increment below raises it to 3 before
                        // the overflowing character, reread through i--, is appended.
                        segmentLength = 2;
                    }
                    stringBuilder.Length = 0;
                    i--;
                }
                segmentLength++;
            }
            if (stringBuilder.Length > 0)
            {
                arrayList.Add(stringBuilder.ToString());
            }
            return (string[])arrayList.ToArray(typeof(string));
        }


        public static string[] SubStrByChar2(string stringToSub)
        {
            int subLength = 70;
            int segmentIndex = 0;
            char[] characters = stringToSub.ToCharArray();
            int length = stringToSub.Length;
            ArrayList arrayList = new ArrayList();
            StringBuilder stringBuilder = new StringBuilder();
            int segmentLength = 0;
            if (length > subLength)
            {
                // Long text reserves 4 characters in the first segment for the trailing marker
                // "(续下)".
                segmentLength = 4;
            }
            for (int i = 0; i < characters.Length; i++)
            {
                if (segmentLength < subLength)
                {
                    stringBuilder.Append(characters[i]);
                }
                else
                {
                    // The first segment gets only a trailing marker, and later full segments get
                    // markers at both ends.
                    if (segmentIndex == 0)
                    {
                        stringBuilder.Append("(续下)");
                    }
                    else
                    {
                        stringBuilder.Insert(0, "(续上)");
                        stringBuilder.Insert(stringBuilder.Length, "(续下)");
                    }
                    arrayList.Add(stringBuilder.ToString());
                    // 7 plus the increment below gives 8, reserving room for two 4-character
                    // markers, so a middle segment carries 62 characters of text and stays at 70.
                    segmentLength = 7;
                    stringBuilder.Length = 0;
                    i--;
                    segmentIndex++;
                }
                segmentLength++;
            }
            if (stringBuilder.Length > 0)
            {
                // For split text the last segment gets only the leading marker; with 100
                // characters, segment one holds 66 plus "(续下)" and segment two the last 34 after
                // "(续上)". Short text is returned as one unmarked segment.
                if (length > subLength)
                {
                    arrayList.Add(stringBuilder.Insert(0, "(续上)").ToString());
                }
                else
                {
                    arrayList.Add(stringBuilder.ToString());
                }
            }
            return (string[])arrayList.ToArray(typeof(string));
        }

        #endregion

    }
}
