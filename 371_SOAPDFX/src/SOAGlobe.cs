/*
 * Static string helpers for the PDF control. They cover plain Base64 in the machine's default code
 * page or in UTF-8, a reversible variant that Base64-encodes and then shifts alternate bytes by
 * two for the hidden-field payload, and extension lookup by file name. Each method catches every
 * exception and returns a fallback instead of throwing: the codecs return their input as is, and
 * GetExtension returns an empty string.
 */
using System;
using System.Web;

namespace SOAPDFX
{
    class SOAGlobe
    {
        public SOAGlobe()
        {
        }

        /// <summary>
        /// HiddenField 编码
        /// </summary>
        public static string HiddenFieldEncode(string code)
        {
            string strCode = "";
            try
            {
                byte[] bBase64 = System.Text.Encoding.Default.GetBytes(code);
                strCode = System.Convert.ToBase64String(bBase64);
                byte[] bBase64_2 = System.Text.Encoding.Default.GetBytes(strCode);
                // Even positions drop by 2 and odd positions rise by 2, so "QQ==" becomes "OS;?".
                // Byte arithmetic wraps modulo 256, and HiddenFieldDecode applies the opposite
                // shift.
                for (int i = 0; i < bBase64_2.Length; i++)
                {
                    if (i % 2 == 1)
                    {
                        bBase64_2[i] += 0x02;
                    }
                    else
                    {
                        bBase64_2[i] -= 0x02;
                    }
                }
                strCode = System.Text.Encoding.Default.GetString(bBase64_2);
            }
            catch
            {
                // Any failure, including a null input that GetBytes rejects, returns the input
                // itself, so null stays null.
                strCode = code;
            }
            return strCode;
        }

        /// <summary>
        /// HiddenField 解码
        /// </summary>
        public static string HiddenFieldDecode(string code)
        {
            string strCode = "";
            try
            {
                byte[] bBase64_2 = System.Text.Encoding.Default.GetBytes(code);
                // Undoes the HiddenFieldEncode shift by position parity before the Base64 step, so
                // both methods must keep the same parity rule and the same offset of 2.
                for (int i = 0; i < bBase64_2.Length; i++)
                {
                    if (i % 2 == 1)
                    {
                        bBase64_2[i] -= 0x02;
                    }
                    else
                    {
                        bBase64_2[i] += 0x02;
                    }
                }
                string strBase64_2 = System.Text.Encoding.Default.GetString(bBase64_2);
                byte[] code_2 = System.Convert.FromBase64String(strBase64_2);
                strCode = System.Text.Encoding.Default.GetString(code_2);
            }
            catch
            {
                // Input that is not valid Base64 once unshifted, such as plain text, comes back
                // unchanged.
                strCode = code;
            }
            return strCode;
        }

        /// <summary>
        /// Base64Encode（机器默认编码）
        /// </summary>
        public static string Base64Encode(string code)
        {
            string strCode = "";
            try
            {
                byte[] encode = System.Text.Encoding.Default.GetBytes(code);
                strCode = System.Convert.ToBase64String(encode);
            }
            catch
            {
                strCode = code;
            }
            return strCode;
        }

        /// <summary>
        /// Base64Decode（机器默认编码）
        /// </summary>
        public static string Base64Decode(string code)
        {
            string strCode = "";
            try
            {
                byte[] decode = System.Convert.FromBase64String(code);
                strCode = System.Text.Encoding.Default.GetString(decode);
            }
            catch
            {
                // A FormatException from non-Base64 input lands here, and the input is returned as
                // is.
                strCode = code;
            }
            return strCode;
        }

        /// <summary>
        /// Base64Encode（UTF-8编码）
        /// </summary>
        public static string Base64Encode_UTF8(string code)
        {
            string strCode = "";
            try
            {
                // Unlike Base64Encode, the bytes do not depend on the server's code page, so
                // non-ASCII text round-trips through Base64Decode_UTF8 on any machine.
                byte[] encode = System.Text.Encoding.UTF8.GetBytes(code);
                strCode = System.Convert.ToBase64String(encode);
            }
            catch
            {
                strCode = code;
            }
            return strCode;
        }

        /// <summary>
        /// Base64Decode（UTF-8编码）
        /// </summary>
        public static string Base64Decode_UTF8(string code)
        {
            string strCode = "";
            try
            {
                byte[] decode = System.Convert.FromBase64String(code);
                strCode = System.Text.Encoding.UTF8.GetString(decode);
            }
            catch
            {
                strCode = code;
            }
            return strCode;
        }

        /// <summary>
        /// 根据文件名获取扩展名
        /// </summary>
        /// <param name="fileName">文件名，最好是全路径</param>
        /// <returns>文件扩展名</returns>
        public static string GetExtension(string fileName)
        {
            try
            {
                // For "a.pdf", pFrom is 1 and Substring(1, 4) gives ".pdf", dot included. With no
                // dot, pFrom is -1, Substring throws and the catch returns an empty string, as it
                // also does for null.
                int pFrom = fileName.LastIndexOf(".");
                return fileName.Substring(pFrom, fileName.Length - pFrom);
            }
            catch
            {
                return string.Empty;
            }
        }
    }
}
