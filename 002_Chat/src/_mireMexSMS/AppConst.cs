using System;

namespace _mireMexSMS
{
    /// <summary>
    /// 常量
    /// </summary>
    public class AppConst
    {
        #region 常量定义
        
        /// <summary>
        /// 日期格式
        /// </summary>
        public const string DateFormatLong = "yyyy-MM-dd HH:mm:ss";
        /// <summary>
        /// DateFormatShort is a plain date. DateFormatLong uses "HH", a 24-hour clock,
        /// so 13:05 and 01:05 print differently.
        /// </summary>
        public const string DateFormatShort = "yyyy-MM-dd";

        /// <summary>
        /// 数字字符格式
        /// </summary>
        public const string DecimalFormat = "#####0.00";

        /// <summary>
        /// 短整型空值
        /// </summary>
        public const short ShortNull = -1;
        /// <summary>
        /// 整型空值
        /// </summary>
        public const int IntNull = 0;
        /// <summary>
        /// 数字型空值
        /// </summary>
        public readonly static decimal DecimalNull = -999;
        /// <summary>
        /// 日期型空值
        /// </summary>
        public static DateTime DateTimeNull;
        /// <summary>
        /// 字符型空值
        /// </summary>
        public const string StringNull = "";

        /// <summary>
        /// 返回\\ALL\\
        /// </summary>
        public const string AllSelectString = "--- ALL ---";

        #endregion 常量定义

        #region 构造函数
        /// <summary>
        /// DateTimeNull is filled once in the static constructor and stands for an absent date.
        /// Callers compare against 1900-01-01, not DateTime.MinValue.
        /// </summary>
        static AppConst()
        {
            DateTimeNull = DateTime.Parse("1900-01-01");
        }
        #endregion
    }

}
